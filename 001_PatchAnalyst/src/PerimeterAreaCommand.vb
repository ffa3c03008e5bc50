' Adds or refreshes area and perimeter fields on the layer selected in the current ArcMap
' document. OnCreate stores the application hook in m_application, and the Map property, Enabled
' and OnClick all read the document through that field, so they depend on OnCreate having run.
' OnClick checks for layers and a selected layer, sets map units, asks the user to confirm, and
' then hands the layer to CommonProcesses.AddAreaAndPerimFields.
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI


''' <summary>
''' The ProgId and the three GUID constants give the class its fixed COM identity, and changing
''' ClassId makes it register as a different command.
''' </summary>
<ProgId("PatchAnalyst.PerimeterAreaCommand")> _
<ComClass(PerimeterAreaCommand.ClassId, PerimeterAreaCommand.InterfaceId, PerimeterAreaCommand.EventsId)> _
Public NotInheritable Class PerimeterAreaCommand
    Inherits BaseCommand

    Public Const ClassId As String = "210eba6b-8f36-4ece-b10f-5e78c3d4db03"
    Public Const InterfaceId As String = "75f58248-9bc1-4ed3-ac4a-9abffe88a546"
    Public Const EventsId As String = "77aa238a-b498-4995-b95a-758d59dc64f0"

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
        ' The doubled braces in the format string are literal braces, so this ClassId gives
        ' HKEY_CLASSES_ROOT\CLSID\{210eba6b-8f36-4ece-b10f-5e78c3d4db03}, and unregistration
        ' builds the same key.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        MxCommands.Register(regKey)

    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' Returns the focus map of the hooked document, and the cast expects that document to be an
    ''' IMxDocument.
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
        m_caption = "Add/Refresh Area and Perimeter fields" 'localizable text
        m_message = "" 'localizable text
        m_toolTip = "" 'localizable text
        m_name = "PatchAnalyst_addAreaAndPerimeter"  'unique id, non-localizable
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
        ' An empty map is reported before the selection is checked.
        If Map.LayerCount = 0 Then
            MsgBox("There are no layers loaded.  Cannot continue.")
            Exit Sub
        End If

        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If
        Dim doc As IBasicDocument = DirectCast(m_application.Document, IBasicDocument)

        'There should only be one layer selected
        If doc.SelectedLayer Is Nothing Then
            MsgBox("You need to have one, and only one, layer selected.", MsgBoxStyle.Information, "Invalid Layer Selection")
            Exit Sub
        End If

        ' Map units are checked and set before the confirmation prompt, so they are in place
        ' before the fields are calculated.
        CheckAndSetMapUnits(m_application)

        'Get Confirmation Form
        Dim confirmChange As MsgBoxResult = MsgBox("Calculate Area and Perimeter for " & doc.SelectedLayer.Name & "?", MsgBoxStyle.YesNo, "Confirm Change")
        If confirmChange = MsgBoxResult.No Then
            Exit Sub
        End If

        ' The layer named in the prompt is read again here, and it is the layer whose fields are
        ' added or refreshed.
        Dim layer As ILayer = doc.SelectedLayer
        Dim runQuietly As Boolean = False

        CommonProcesses.AddAreaAndPerimFields(layer, runQuietly)

    End Sub

    ''' <summary>
    ''' The host reads this to enable or disable the button, and it is True only while the focus map
    ''' holds at least one layer. Because it is overridden, m_enabled from OnCreate plays no part in
    ''' it.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return (TryCast(m_application.Document, IMxDocument).FocusMap.LayerCount > 0)
        End Get
    End Property

#End Region

End Class
