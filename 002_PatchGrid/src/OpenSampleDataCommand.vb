Imports System
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.IO

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework

Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile

''' <summary>
''' Toolbar command that opens the installed sample data folder in the desktop's file manager, or reports that
''' it is absent.
''' </summary>
<ComClass(OpenSampleDataCommand.ClassId, OpenSampleDataCommand.InterfaceId, OpenSampleDataCommand.EventsId), _
ProgId("PatchGrid.OpenSampleDataCommand")> _
Public NotInheritable Class OpenSampleDataCommand
    Inherits BaseCommand

    ''' <summary>
    ''' COM class, interface and event ids used by ComClass. The class id ends up in the registry
    ''' key, so keep them fixed once registered.
    ''' </summary>
    Public Const ClassId As String = "5588e603-9130-4c5d-aef8-f0b3905023e4"
    Public Const InterfaceId As String = "0108c992-1873-45e0-89e8-6c95c9a8a194"
    Public Const EventsId As String = "e83d0d5d-1156-4377-8dd7-6da9bd4e2162"

    Private m_application As IApplication

    <ComVisible(False), ComRegisterFunction()> _
    Public Overloads Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComVisible(False), ComUnregisterFunction()> _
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
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces are String.Format escapes, giving e.g.
        ' HKEY_CLASSES_ROOT\CLSID\{5588e603-9130-4c5d-aef8-f0b3905023e4}.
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

    Public Sub New()
        MyBase.New()
        m_category = "" 'localizable text 
        m_caption = "Open Sample Data location"  'localizable text 
        m_message = ""  'localizable text
        m_toolTip = ""  'localizable text
        m_name = "patchGrid_OpenSampleData"  'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub

    ''' <summary>
    ''' A Nothing hook leaves the command disabled and m_application unset. Any other hook enables
    ''' it, whether or not it is ArcMap.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        m_application = hook

        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = True
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' Directory.Exists returns False rather than throwing for a missing path or one the user
        ' cannot read, so both cases get the message below.
        If IO.Directory.Exists(CommonGridProcesses.sampleDataLocation) Then
            ' The file manager opens its own window on the folder. The call does not wait for it to close.
            System.Diagnostics.Process.Start("xdg-open", """" & CommonGridProcesses.sampleDataLocation & """")
        Else
            MsgBox("The Sample Data does not appear to be installed on this computer", MsgBoxStyle.OkOnly)
        End If

    End Sub

End Class
