Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI


''' <summary>
''' Toolbar command that opens the sample data folder in the desktop's file manager.
''' </summary>
<ProgId("PatchAnalyst.OpenSampleDataCommand")> _
<ComClass(OpenSampleDataCommand.ClassId, OpenSampleDataCommand.InterfaceId, OpenSampleDataCommand.EventsId)> _
Public NotInheritable Class OpenSampleDataCommand
    Inherits BaseCommand

    ''' <summary>
    ''' These GUIDs form the COM identity. Changing ClassId changes the registered CLSID.
    ''' </summary>
    Public Const ClassId As String = "5588e603-9130-4c5d-aef8-f0b3905023e4"
    Public Const InterfaceId As String = "0108c992-1873-45e0-89e8-6c95c9a8a194"
    Public Const EventsId As String = "e83d0d5d-1156-4377-8dd7-6da9bd4e2162"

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
        m_caption = "Open Sample Data location" 'localizable text
        m_message = "" 'localizable text
        m_toolTip = "" 'localizable text
        m_name = "patchAnalyst_OpenSampleData"  'unique id, non-localizable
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

            ' Both branches enable the command, so unlike the other commands it is not limited to
            ' ArcMap. No Enabled override exists, so this value stands.
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    Public Overrides Sub OnClick()
        ' Checks that the folder exists first, so a missing install gives a message instead of
        ' the file manager receiving a path that does not exist.
        If System.IO.Directory.Exists(CommonProcesses.sampleDataLocation) Then
            System.Diagnostics.Process.Start("xdg-open", """" & CommonProcesses.sampleDataLocation & """")
        Else
            MsgBox("The Sample Data does not appear to be installed on this computer")
        End If
    End Sub

#End Region

End Class
