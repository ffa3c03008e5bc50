Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI


''' <summary>
''' Toolbar command that opens the spatial statistics dialog. ArcMap creates it through COM by this
''' ProgId and the class GUID below.
''' </summary>
<ProgId("PatchAnalyst.SpatialStatsCommand")> _
<ComClass(SpatialStatsCommand.ClassId, SpatialStatsCommand.InterfaceId, SpatialStatsCommand.EventsId)> _
Public NotInheritable Class SpatialStatsCommand
    Inherits BaseCommand

    ''' <summary>
    ''' These GUIDs form the COM identity. Changing ClassId changes the CLSID that gets registered,
    ''' so ArcMap sees the result as a different command.
    ''' </summary>
    Public Const ClassId As String = "f0916e1a-8274-4b23-8c67-5e2f6a736412"
    Public Const InterfaceId As String = "33bf1d2b-df2f-4ead-95f3-28045045712b"
    Public Const EventsId As String = "fe337a92-5ab2-40af-835d-93468d153295"

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces stay as literal braces, giving "HKEY_CLASSES_ROOT\CLSID\{<guid>}".
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        ' Adds the CLSID to the ArcMap commands component category, so the command appears in the
        ' ArcMap customize list.
        MxCommands.Register(regKey)

    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        MxCommands.Unregister(regKey)

    End Sub

#End Region

#Region "Public Constructor"

    Public Sub New()
        m_category = "" ' localizable text 
        m_caption = "Spatial Statistics" 'localizable text
        m_message = "" 'localizable text
        m_toolTip = "" 'localizable text
        m_name = "PatchAnalyst_SpatialStatistics"  'unique id, non-localizable
    End Sub

#End Region

#Region "Overridden Class Methods"

    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    Public Overrides Sub OnClick()
        ' Enabled is checked again so the dialog opens only while the focus map has at least one
        ' layer.
        If Enabled Then
            ' Runs before the form is constructed, so anything it sets on the map is in place when
            ' the form reads it.
            CheckAndSetMapUnits(m_application)
            Dim spatialStatsForm As New SpatialStatisticsForm(m_application)
            ' Modal, so OnClick returns only after the dialog closes.
            spatialStatsForm.ShowDialog()

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Enables the computing of spatial statistics button 
    ''' If No Map layers then disable
    ''' </summary>
    ''' <returns>DISABLE/ENABLE</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Enabled() As Boolean

        Get
            ' Polled by ArcMap, and the m_enabled value from OnCreate is not consulted here. The
            ' button is disabled whenever the focus map has no layers.
            Return TryCast(m_application.Document, IMxDocument).FocusMap.LayerCount > 0
        End Get
    End Property

    ''' <summary>
    ''' Gets the active view of the ArcMap document
    ''' </summary>
    ''' <returns>The arcmap active view</returns>
    ''' <remarks></remarks>

    Public Function GetActiveViewFromArcMap(ByVal application As ESRI.ArcGIS.Framework.IApplication) As IActiveView

        ' Returns Nothing when there is no application. Otherwise it returns the active view of
        ' the document.
        If application Is Nothing Then

            Return (Nothing)

        Else

            Dim doc As IMxDocument = TryCast(application.Document, IMxDocument)
            Return (doc.ActiveView)

        End If

    End Function

End Class
