' Adds an ArcMap command that opens the form for creating core areas. The application hook saved
' in OnCreate is passed to CreateCoresForm, after OnClick has run
' CommonProcesses.CheckAndSetMapUnits. Enabled is overridden to count layers in the focus map, so
' the command is available only when that map holds at least one layer, whatever OnCreate set in
' m_enabled.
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

<ComClass(CreateCoresCommand.ClassId, CreateCoresCommand.InterfaceId, CreateCoresCommand.EventsId), ProgId("PatchAnalyst.CreateCoresCommand")> _
Public NotInheritable Class CreateCoresCommand


    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "621ca0a6-cc94-4f86-9b32-fe6eaf3c72d2"
    Public Const InterfaceId As String = "02815917-f046-42d4-9a80-c891e31b9f31"
    Public Const EventsId As String = "f01baa83-a72c-4724-b6d2-6757ad46723e"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComVisible(False), ComUnregisterFunctionAttribute()> _
   Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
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

    Public Sub New()
        MyBase.New()

        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "Create core areas"  'localizable text 
        MyBase.m_message = ""  'localizable text 
        MyBase.m_toolTip = ""  'localizable text 
        MyBase.m_name = "patchAnalyst_Create_cores"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub

    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return

        ' The stored application is later cast to reach the document in Enabled and is handed to
        ' the form in OnClick.
        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    Public Overloads Overrides Sub OnClick()
        CommonProcesses.CheckAndSetMapUnits(m_application)

        Dim createCoresForm As CreateCoresForm
        ' The form receives the application in its constructor, so it has the hook from the moment
        ' it is built.
        createCoresForm = New CreateCoresForm(m_application)
        createCoresForm.ShowDialog()
        ' ShowDialog returns only after the form closes, so Dispose never runs while the form is
        ' still shown.
        createCoresForm.Dispose()
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' TryCast returns Nothing when the document is not an IMxDocument, and the next line
            ' then throws NullReferenceException; a null m_application fails the same way.
            Dim lMxDoc As IMxDocument = TryCast(m_application.Document, IMxDocument)
            ' A focus map with 0 layers gives False and disables the command; with 3 layers, 3 > 0
            ' gives True.
            Return lMxDoc.FocusMap.LayerCount > 0
        End Get
    End Property

End Class
