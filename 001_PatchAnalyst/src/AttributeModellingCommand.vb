' Adds an ArcMap command that opens the attribute modelling form for the current application.
' OnCreate stores the application hook, and every later member reads it. Before the form is built,
' OnClick runs CommonProcesses.CheckAndSetMapUnits. The Enabled override asks
' CommonProcesses.IsLayerSelected each time ArcMap queries the command, so the command is
' available only while that check returns True.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.SystemUI

<ComClass(AttributeModellingCommand.ClassId, AttributeModellingCommand.InterfaceId, AttributeModellingCommand.EventsId), _
ProgId("PatchAnalyst.AttributeModellingCommand")> _
Public NotInheritable Class AttributeModellingCommand

    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "193cb54f-fd7f-4d0c-ba97-202e7d48616d"
    Public Const InterfaceId As String = "b81621ff-6e20-47f9-a06f-d5178eccdae8"
    Public Const EventsId As String = "f90c8fa8-9e03-4eb6-8d9b-a7df1572faca"
#End Region

    ''' <summary>
    ''' This stays Nothing until OnCreate receives a non-null hook, and Map, OnClick and Enabled all
    ''' depend on it being set.
    ''' </summary>
    Private m_application As IApplication
#Region "COM Registration Function(s)"
    <ComVisible(False), ComRegisterFunctionAttribute()> _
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
        MyBase.m_caption = "Attribute Modelling"  'localizable text 

        MyBase.m_message = ""  'localizable text 
        MyBase.m_toolTip = ""  'localizable text 
        MyBase.m_name = "patchAnalyst_attributeModelling"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub

    ''' <summary>
    ''' Gives the map that has focus in the open document; if OnCreate never stored an application,
    ''' reading this throws NullReferenceException.
    ''' </summary>
    Public ReadOnly Property Map() As IMap
        Get
            Dim mxdoc As IMxDocument

            ' The assignment casts the document to IMxDocument implicitly, which Option Strict Off
            ' allows.
            mxdoc = m_application.Document
            Return mxdoc.FocusMap
        End Get
    End Property

    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return

        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    Public Overloads Overrides Sub OnClick()
        ' The map-unit check runs before the form is constructed, so anything it sets on the
        ' application is already in place when the form reads it.
        CommonProcesses.CheckAndSetMapUnits(m_application)
        Dim lDAForm As AttributeModellingForm

        lDAForm = New AttributeModellingForm(m_application)
        lDAForm.ShowDialog()
        lDAForm.Dispose()
    End Sub

    ''' <summary>
    ''' Overriding Enabled replaces the base class's use of m_enabled, so the ArcMap check in
    ''' OnCreate does not decide whether this command is enabled.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get

            ' The result depends on the current layer selection, so it changes as the user selects
            ' layers.
            Return CommonProcesses.IsLayerSelected(m_application)
        End Get
    End Property



End Class
