' Opens the regional analysis dialog for the current ArcMap document. OnCreate stores the
' application hook, which the Map property, Enabled and OnClick read. OnClick builds a
' RegionalAnalysisForm from that hook, sets map units, shows the form modally and disposes it once
' it closes.
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI


<ProgId("PatchAnalyst.RegionalAnalysisCommand")> _
<ComClass(RegionalAnalysisCommand.ClassId, RegionalAnalysisCommand.InterfaceId, RegionalAnalysisCommand.EventsId)> _
Public NotInheritable Class RegionalAnalysisCommand
    Inherits BaseCommand

    Public Const ClassId As String = "f7f5422e-d3a1-4b10-96a8-4942653a6c1e"
    Public Const InterfaceId As String = "152b07ff-b436-45c1-983b-026c2cca8ed6"
    Public Const EventsId As String = "a9440472-b76a-4a29-afc2-667ff5b5101d"

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' The host runs these on COM registration and unregistration to add the class to the
    ''' MxCommands category or remove it.
    ''' </summary>
    <ComVisible(False), _
    ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComVisible(False), _
    ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are literal braces, so this ClassId gives
        ' HKEY_CLASSES_ROOT\CLSID\{f7f5422e-d3a1-4b10-96a8-4942653a6c1e}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        MxCommands.Register(regKey)

    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' Returns the focus map of the hooked document, which Enabled uses for its layer count.
    ''' </summary>
    Public ReadOnly Property Map() As IMap
        Get
            Dim mxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            Return mxDoc.FocusMap
        End Get
    End Property

#Region "Public Constructor"

    Public Sub New()
        m_category = "" ' localizable text 
        m_caption = "Analysis by Regions" 'localizable text
        m_message = "" 'localizable text
        m_toolTip = "" 'localizable text
        m_name = "patchAnalyst_AnalysisByRegion"  'unique id, non-localizable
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
        ' The form is created before the hook check, so the failure branch disposes it before
        ' leaving.
        Dim regionAnalysis As New RegionalAnalysisForm(m_application)
        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.Exclamation, "Cannot Continue")
            regionAnalysis.Dispose()
            Exit Sub
        End If

        ' Map units are set before the dialog opens, so the form works with them already in place.
        CheckAndSetMapUnits(m_application)

        ' ShowDialog blocks until the user closes the form, so the Dispose after it runs only once
        ' the dialog is finished.
        regionAnalysis.ShowDialog()
        regionAnalysis.Dispose()

    End Sub

    ''' <summary>
    ''' The button is enabled only while the focus map holds at least one layer.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return (Map.LayerCount > 0)
        End Get
    End Property

#End Region


End Class
