' Adds an ArcMap command that opens the batch processing form. OnCreate stores the application
' hook and enables the command only when the host is ArcMap. OnClick first runs
' CommonProcesses.CheckAndSetMapUnits, then builds BatchForm, gives it the hook through its
' ArcMapHook property, and shows it modally. Because Enabled is not overridden, the m_enabled
' value set in OnCreate is what ArcMap sees.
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

<ComClass(BatchParameterCommand.ClassId, BatchParameterCommand.InterfaceId, BatchParameterCommand.EventsId), ProgId("PatchAnalyst.BatchParameterCommand")> _
Public NotInheritable Class BatchParameterCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "45b861b4-d899-43e8-9b75-ad05c19952b5"
    Public Const InterfaceId As String = "4d390ef4-d0bf-4551-b477-f161ef9bc87f"
    Public Const EventsId As String = "ddd85e83-024a-4839-8227-8a105c9d2394"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Putting the two attributes on separate lines has the same effect as the single combined list
    ''' used in the other command classes.
    ''' </summary>
    <ComVisible(False)> _
    <ComRegisterFunction()> _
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
        MyBase.m_caption = "Set and Run Batch Processes"  'localizable text 
        MyBase.m_message = ""  'localizable text 
        MyBase.m_toolTip = ""  'localizable text 
        MyBase.m_name = "patchAnalyst_Batch_processing"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub

    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return

        ' If the hook is not an IApplication, CType throws, and the command is never set up.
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
        Dim lBatchForm As BatchForm
        lBatchForm = New BatchForm
        ' BatchForm gets the application through a property, not a constructor argument, so it
        ' must be set before ShowDialog for the form to see it once it is open.
        lBatchForm.ArcMapHook = m_application
        lBatchForm.ShowDialog()
        ' The modal form is disposed explicitly after it closes, because closing it does not
        ' release it.
        lBatchForm.Dispose()
    End Sub

End Class
