' Adds an About command to ArcMap, found through COM category registration. Registering writes the
' class's CLSID key into the MxCommands category, and unregistering removes it. OnCreate keeps the
' host and enables the command only under ArcMap. OnClick shows AboutForm2 modally and releases it
' afterwards.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs

Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' Registered in the MxCommands category so the menu can add it by the ProgId
''' "PatchGrid.AboutCommand".
''' </summary>
<ComClass(AboutCommand.ClassId, AboutCommand.InterfaceId, AboutCommand.EventsId), ProgId("PatchGrid.AboutCommand")> _
Public NotInheritable Class AboutCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' The ComClass attribute builds the COM identity from these constants, so the registry key
    ''' written at registration follows ClassId; changing it leaves any old registration orphaned.
    ''' </summary>
    Public Const ClassId As String = "02b543a3-8fae-4cb7-8c69-340ecb7614a0"
    Public Const InterfaceId As String = "cc2bff91-983a-4c8c-becf-3a080cf5e770"
    Public Const EventsId As String = "59a89151-afe5-4818-ab9c-00d3078f1f2b"
#End Region

    Private m_application As IApplication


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
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces come out as literal braces, giving
        ' HKEY_CLASSES_ROOT\CLSID\{02b543a3-...} for this class.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    Public Sub New()
        MyBase.New()

        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "About Patch Grid"  'localizable text 
        MyBase.m_message = ""  'localizable text 
        MyBase.m_toolTip = ""  'localizable text 
        MyBase.m_name = "patchGrid_about"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub

    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        ' With no hook, nothing is stored and m_enabled keeps the base class's value.
        If hook Is Nothing Then Return

        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            ' The command is enabled only when the hook is an ArcMap application; any other
            ' IApplication host gets a disabled command.
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If


    End Sub

    Public Overloads Overrides Sub OnClick()
        Dim aboutForm As AboutForm2

        aboutForm = New AboutForm2()

        aboutForm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here once
        ' the dialog returns.
        aboutForm.Dispose()
    End Sub

End Class
