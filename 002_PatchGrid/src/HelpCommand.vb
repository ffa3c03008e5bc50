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
''' Toolbar command that opens pa_help.chm from the add-in's own folder. Only one help window is
''' kept open at a time.
''' </summary>
<ComClass(HelpCommand.ClassId, HelpCommand.InterfaceId, HelpCommand.EventsId), _
ProgId("PatchGrid.HelpCommand")> _
Public NotInheritable Class HelpCommand
    Inherits BaseCommand

    ''' <summary>
    ''' ComClass takes these as the COM class, interface and event ids. Registration writes the
    ''' class id under HKEY_CLASSES_ROOT\CLSID, so changing one after registering needs an
    ''' unregister and re-register.
    ''' </summary>
    Public Const ClassId As String = "74f87b42-c92a-437a-a798-df05ebf80b85"
    Public Const InterfaceId As String = "c4ad43d1-1b1e-4b88-98eb-e98891d20472"
    Public Const EventsId As String = "22475026-0ae4-4626-a0c2-c68a36e5da69"


    Private m_application As IApplication
    Private m_helpProcess As Process
    Private helpFileClosed As Boolean

    <ComVisible(False), ComRegisterFunctionAttribute()> _
    Public Overloads Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComVisible(False), ComUnregisterFunctionAttribute()> _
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
        ' Doubled braces are String.Format escapes, giving e.g.
        ' HKEY_CLASSES_ROOT\CLSID\{74f87b42-c92a-437a-a798-df05ebf80b85}.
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

    Public Sub New()
        MyBase.New()
        m_category = "" 'localizable text 
        m_caption = "Patch Analyst Help"  'localizable text 
        m_message = ""  'localizable text
        m_toolTip = ""  'localizable text
        m_name = "PatchGrid_Help"  'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub

    ''' <summary>
    ''' The command stays disabled when hook is Nothing, because m_enabled is only set inside this
    ''' check.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = hook
            m_enabled = True
        End If

        helpFileClosed = True
    End Sub

    Public Overrides Sub OnClick()
        'the same help process is used between
        'button clicks unless the process hasexited.
        If m_helpProcess Is Nothing OrElse m_helpProcess.HasExited Then
            If m_helpProcess IsNot Nothing Then m_helpProcess.Dispose()
            m_helpProcess = New Process()
        Else
            Exit Sub
        End If

        ' xdg-open opens the .chm path in the viewer associated with .chm files.
        Dim psi As ProcessStartInfo = New ProcessStartInfo("xdg-open", """" & IO.Path.Combine(My.Application.Info.DirectoryPath, "pa_help.chm") & """")
        m_helpProcess.StartInfo = psi
        ' With ErrorDialog False, a missing file or missing association makes Start throw instead
        ' of showing the Windows error dialog. That is shown, and no process is kept, so the next
        ' click tries again.
        m_helpProcess.StartInfo.ErrorDialog = False
        Try
            m_helpProcess.Start()
        Catch ex As Exception
            m_helpProcess = Nothing
            MsgBox("The help file could not be opened." & vbNewLine & ex.Message)
            Exit Sub
        End Try
        helpFileClosed = False
    End Sub

End Class
