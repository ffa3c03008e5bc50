' Stand-in for the ArcObjects host-side namespaces (Framework, ArcMapUI, SystemUI, ADF, esriSystem,
' GeoprocessingUI, Geoprocessing): the types and members PatchAnalyst and PatchGrid call, no more.

Namespace ESRI.ArcGIS.Framework
    ''' <summary>
    ''' Declares the host-application, command, menu, extension and toolbox types as bare interfaces
    ''' and small classes with nothing behind them. The only working logic is the extension manager:
    ''' it records extension IDs as they are added, and for each one it hands back an extension
    ''' whose state always reads unavailable.
    ''' </summary>
    Public Interface IApplication
        ReadOnly Property Document() As Object
        ReadOnly Property hWnd() As Integer
        Function FindExtensionByCLSID(ByVal extensionCLSID As ESRI.ArcGIS.esriSystem.UID) As ESRI.ArcGIS.esriSystem.IExtension
    End Interface

    Public Interface IRootLevelMenu
    End Interface
End Namespace

Namespace ESRI.ArcGIS.SystemUI
    Public Interface ICommand
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ADF
    Public Interface IADFMarker
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs
    ''' <summary>Component categories: registration happens only at install time, which is not run here.</summary>
    Public Class MxCommands
        Public Shared Sub Register(ByVal regKey As String)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
        End Sub
    End Class

    Public Class MxCommandBars
        ''' <summary>
        ''' Like MxCommands above, this does nothing. In ArcObjects these calls write the
        ''' component-category entries to the registry, so nothing is registered here.
        ''' </summary>
        Public Shared Sub Register(ByVal regKey As String)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.ADF.BaseClasses
    Public MustInherit Class BaseCommand
        Protected m_category As String
        Protected m_caption As String
        Protected m_message As String
        Protected m_toolTip As String
        Protected m_name As String
        Protected m_enabled As Boolean = True

        Public MustOverride Sub OnCreate(ByVal hook As Object)
        Public Overridable Sub OnClick()
        End Sub
        Public Overridable ReadOnly Property Enabled() As Boolean
            Get
                Return m_enabled
            End Get
        End Property
        Public Overridable ReadOnly Property Caption() As String
            Get
                Return m_caption
            End Get
        End Property
    End Class

    Public MustInherit Class BaseMenu
        ''' <summary>Item ProgIds in AddItem order; Nothing stands for a BeginGroup separator.</summary>
        Public ReadOnly Items As New List(Of String)
        Protected Sub AddItem(ByVal progId As String)
            Items.Add(progId)
        End Sub
        Protected Sub BeginGroup()
            Items.Add(Nothing)
        End Sub
        Public Overridable ReadOnly Property Caption() As String
            Get
                Return ""
            End Get
        End Property
        Public Overridable ReadOnly Property Name() As String
            Get
                Return ""
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.esriSystem
    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimalDegrees = 11
        esriDecimeters = 12
    End Enum

    Public Interface IUID
        Property Value() As Object
    End Interface

    Public Class UID
        Implements IUID
        Public Property Value() As Object Implements IUID.Value
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IArray
        ReadOnly Property Count() As Integer
        ReadOnly Property Element(ByVal index As Integer) As Object
    End Interface

    Public Interface IExtension
        ReadOnly Property Name() As String
    End Interface

    Public Interface IExtensionConfig
        Property State() As esriExtensionState
    End Interface

    Public Enum esriExtensionState
        esriESEnabled = 1
        esriESDisabled = 2
        esriESUnavailable = 4
    End Enum

    Public Interface IExtensionManager
        Function FindExtension(ByVal nameOrID As Object) As IExtension
    End Interface

    Public Interface IExtensionManagerAdmin
        Sub AddExtension(ByVal extensionCLSID As IUID, ByVal initializationData As Object)
    End Interface

    ''' <summary>
    ''' The extension manager. Licensed extensions are checked out from a licence server, and this
    ''' machine has none: every extension it adds is unavailable and refuses to be enabled.
    ''' </summary>
    Public Class ExtensionManagerClass
        Implements IExtensionManager, IExtensionManagerAdmin
        Private ReadOnly m_extensions As New Dictionary(Of String, UnlicensedExtension)

        ''' <summary>
        ''' initializationData is dropped, unlike ArcObjects, which passes it on to the added
        ''' extension at startup. Adding an ID that is already present keeps the first entry and
        ''' adds nothing.
        ''' </summary>
        Public Sub AddExtension(ByVal extensionCLSID As IUID, ByVal initializationData As Object) Implements IExtensionManagerAdmin.AddExtension
            Dim id As String = CStr(extensionCLSID.Value)
            If Not m_extensions.ContainsKey(id) Then m_extensions.Add(id, New UnlicensedExtension(id))
        End Sub

        Public Function FindExtension(ByVal nameOrID As Object) As IExtension Implements IExtensionManager.FindExtension
            Dim id As String = If(TypeOf nameOrID Is IUID, CStr(nameOrID.Value), CStr(nameOrID))
            If m_extensions.ContainsKey(id) Then Return m_extensions(id)
            Return Nothing
        End Function

        Private Class UnlicensedExtension
            Implements IExtension, IExtensionConfig
            Private ReadOnly m_name As String
            Sub New(ByVal name As String)
                m_name = name
            End Sub
            Public ReadOnly Property Name() As String Implements IExtension.Name
                Get
                    Return m_name
                End Get
            End Property
            Public Property State() As esriExtensionState Implements IExtensionConfig.State
                Get
                    Return esriExtensionState.esriESUnavailable
                End Get
                Set(ByVal value As esriExtensionState)
                    If value = esriExtensionState.esriESEnabled Then
                        Throw New System.Runtime.InteropServices.COMException("No license is available for " & m_name & ".")
                    End If
                End Set
            End Property
        End Class
    End Class
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxApplication
    End Interface

    Public Interface IMxDocument
        ReadOnly Property FocusMap() As ESRI.ArcGIS.Carto.IMap
        ReadOnly Property ActiveView() As ESRI.ArcGIS.Carto.IActiveView
        ReadOnly Property CurrentContentsView() As IContentsView
        Sub UpdateContents()
    End Interface

    Public Interface IBasicDocument
        ReadOnly Property SelectedLayer() As ESRI.ArcGIS.Carto.ILayer
        ReadOnly Property SelectedItem() As Object
    End Interface

    Public Interface IContentsView
        Property SelectedItem() As Object
    End Interface

    Public Interface ITableWindow
    End Interface

    Public Interface ITableWindow2
        Inherits ITableWindow
        Function FindViaLayer(ByVal layer As ESRI.ArcGIS.Carto.ILayer) As ITableWindow
        WriteOnly Property Layer() As ESRI.ArcGIS.Carto.ILayer
        WriteOnly Property StandaloneTable() As ESRI.ArcGIS.Carto.IStandaloneTable
        WriteOnly Property Application() As ESRI.ArcGIS.Framework.IApplication
        WriteOnly Property ShowSelected() As Boolean
        WriteOnly Property TableSelectionAction() As ESRI.ArcGIS.GeoDatabaseUI.esriTableSelectionActions
        WriteOnly Property ShowAliasNamesInColumnHeadings() As Boolean
        Sub Show(ByVal visible As Boolean)
        Sub Refresh()
    End Interface
End Namespace

Namespace ESRI.ArcGIS.GeoDatabaseUI
    Public Enum esriTableSelectionActions
        esriTableSelectionActionNothing = 0
        esriTableSelectionActionHighlight = 2
    End Enum

    Public Interface ICalculator
        WriteOnly Property Cursor() As ESRI.ArcGIS.Geodatabase.ICursor
        WriteOnly Property Expression() As String
        WriteOnly Property Field() As String
        Function Calculate() As ESRI.ArcGIS.Geodatabase.ICursor
    End Interface

    Public Interface IExportOperation
        Sub ExportFeatureClass(ByVal inputName As ESRI.ArcGIS.Geodatabase.IDatasetName, ByVal queryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter, ByVal selectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet, ByVal outGeometryDef As Object, ByVal outputName As Object, ByVal hWnd As Integer)
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPTool
        ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray
    End Interface

    Public Interface IGPParameter
        ReadOnly Property DataType() As ESRI.ArcGIS.Geodatabase.IGPDataType
    End Interface

    Public Interface IGPParameterEdit
        WriteOnly Property Value() As Object
    End Interface
End Namespace

Namespace ESRI.ArcGIS.GeoprocessingUI
    Public Interface IArcToolboxExtension
        ReadOnly Property ArcToolbox() As IArcToolbox
    End Interface

    Public Interface IArcToolbox
        Function GetToolbyNameString(ByVal toolName As String) As ESRI.ArcGIS.Geoprocessing.IGPTool
        Sub InvokeTool(ByVal hWnd As Integer, ByVal tool As ESRI.ArcGIS.Geoprocessing.IGPTool, ByVal values As ESRI.ArcGIS.esriSystem.IArray, ByVal modal As Boolean)
    End Interface
End Namespace
