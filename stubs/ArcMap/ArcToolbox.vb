' Stand-in for ArcMap's ArcToolbox extension. The geoprocessing tools are the host's and are not
' rebuilt here: a tool is its name and its parameters in the host's order, and invoking it shows a
' dialog naming the tool and each parameter's value.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.GeoprocessingUI

Public Class ArcToolboxExtension
    Implements IExtension, IArcToolboxExtension, IArcToolbox
    ''' <summary>
    ''' Only these two tools exist here, each known only by its parameter names, while ArcToolbox
    ''' holds every system tool.
    ''' </summary>
    Private Shared ReadOnly ToolParameters As New Dictionary(Of String, String()) From {
        {"dissolve_management", {"in_features", "out_feature_class", "dissolve_field", "statistics_fields", "multi_part", "unsplit_lines"}},
        {"intersect_analysis", {"in_features", "out_feature_class", "join_attributes", "cluster_tolerance", "output_type"}}}

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "ArcToolbox"
        End Get
    End Property
    Public ReadOnly Property ArcToolbox() As IArcToolbox Implements IArcToolboxExtension.ArcToolbox
        Get
            Return Me
        End Get
    End Property
    Public Function GetToolbyNameString(ByVal toolName As String) As IGPTool Implements IArcToolbox.GetToolbyNameString
        If Not ToolParameters.ContainsKey(toolName) Then Throw New Runtime.InteropServices.COMException("Tool not found: " & toolName)
        Return New Tool(toolName, ToolParameters(toolName))
    End Function

    ''' <summary>Shows the tool's dialog with the values given (or the tool's own).</summary>
    Public Sub InvokeTool(ByVal hWnd As Integer, ByVal tool As IGPTool, ByVal values As IArray, ByVal modal As Boolean) Implements IArcToolbox.InvokeTool
        Dim parameters As IArray = If(values, tool.ParameterInfo)
        ' Nothing is run: this window only lists each parameter and its value, whereas ArcMap
        ' opens the tool's own dialog, from which the tool can be executed.
        Dim dialog As New Form With {.Text = DirectCast(tool, Tool).Name, .Size = New Drawing.Size(420, 260)}
        Dim list As New ListBox With {.Dock = DockStyle.Fill}
        For i As Integer = 0 To parameters.Count - 1
            Dim parameter As Parameter = parameters.Element(i)
            list.Items.Add(parameter.Name & ": " & parameter.Value)
        Next
        dialog.Controls.Add(list)
        If modal Then dialog.ShowDialog() Else dialog.Show()
    End Sub

    Private Class Tool
        Implements IGPTool
        Public ReadOnly Name As String
        Private ReadOnly m_parameters As ParameterArray
        Sub New(ByVal name As String, ByVal parameterNames As String())
            Me.Name = name
            m_parameters = New ParameterArray(parameterNames.Select(Function(n) New Parameter With {.Name = n}).ToList())
        End Sub
        Public ReadOnly Property ParameterInfo() As IArray Implements IGPTool.ParameterInfo
            Get
                Return m_parameters
            End Get
        End Property
    End Class

    Private Class ParameterArray
        Implements IArray
        Private ReadOnly m_items As List(Of Parameter)
        Sub New(ByVal items As List(Of Parameter))
            m_items = items
        End Sub
        Public ReadOnly Property Count() As Integer Implements IArray.Count
            Get
                Return m_items.Count
            End Get
        End Property
        Public ReadOnly Property Element(ByVal index As Integer) As Object Implements IArray.Element
            Get
                Return m_items(index)
            End Get
        End Property
    End Class

    ''' <summary>A tool parameter; its data type makes values from text as they are.</summary>
    Private Class Parameter
        Implements IGPParameter, IGPParameterEdit, IGPDataType
        Public Name As String
        Public Property Value() As Object Implements IGPParameterEdit.Value
        Public ReadOnly Property DataType() As IGPDataType Implements IGPParameter.DataType
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' The text comes back unchanged, where ArcObjects data types parse it into an IGPValue.
        ''' </summary>
        Public Function CreateValue(ByVal text As String) As Object Implements IGPDataType.CreateValue
            Return text
        End Function
    End Class
End Class
