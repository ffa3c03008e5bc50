Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI


''' <summary>
''' Toolbar command that opens the compiled help file in a separate process.
''' </summary>
<ProgId("PatchAnalyst.PatchHelpCommand")> _
<ComClass(PatchHelpCommand.ClassId, PatchHelpCommand.InterfaceId, PatchHelpCommand.EventsId)> _
Public NotInheritable Class PatchHelpCommand
    Inherits BaseCommand

    ''' <summary>
    ''' These GUIDs form the COM identity. Changing ClassId changes the registered CLSID.
    ''' </summary>
    Public Const ClassId As String = "7e0acca7-cee0-47b3-9d80-9f47e92acfe5"
    Public Const InterfaceId As String = "42578490-2a11-4c77-9b81-0817c2a0df77"
    Public Const EventsId As String = "0956d964-911d-48ec-ac9f-0cfcdd3771f4"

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

    ''' <summary>
    ''' Held across clicks so a second click does not start another viewer while the first is still
    ''' open.
    ''' </summary>
    Private WithEvents m_helpProcess As Process
    Private helpFileClosed As Boolean
    Private m_application As IApplication

#Region "Public Constructor"

    Public Sub New()
        m_category = "" ' localizable text 
        m_caption = "Patch Analyst Help" 'localizable text
        m_message = "" 'localizable text
        m_toolTip = "" 'localizable text
        m_name = "patchAnalyst_help"  'unique id, non-localizable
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
                ' This class does not override Enabled, so this value decides whether the button
                ' is available.
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If

        helpFileClosed = True
    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    Public Overrides Sub OnClick()

        ' A new viewer starts only before the first click or after the previous viewer has exited.
        ' Otherwise the click does nothing.
        If m_helpProcess Is Nothing OrElse m_helpProcess.HasExited Then
            If m_helpProcess IsNot Nothing Then m_helpProcess.Dispose()
            m_helpProcess = New Process
            ' The help file must sit beside the assembly. For example, a DirectoryPath of
            ' "C:\Tools\PA" gives "C:\Tools\PA\pa_help.chm", which xdg-open opens in the viewer
            ' associated with .chm files.
            Dim psi As New ProcessStartInfo("xdg-open", """" & IO.Path.Combine(My.Application.Info.DirectoryPath, "pa_help.chm") & """")
            m_helpProcess.StartInfo = psi
            ' If the start fails, no Windows error dialog is shown. Start throws instead, which is
            ' shown, and no process is kept, so the next click tries again.
            m_helpProcess.StartInfo.ErrorDialog = False
            Try
                m_helpProcess.Start()
            Catch ex As Exception
                m_helpProcess = Nothing
                MsgBox("The help file could not be opened." & vbNewLine & ex.Message)
                Exit Sub
            End Try
            helpFileClosed = False
        End If

    End Sub

#End Region

End Class
