' Stand-in for ArcMap's attribute table window (ArcMapUI.TableWindow) and for the field calculator
' (GeoDatabaseUI.Calculator): a form with a grid of a table's rows, and a calculator over a cursor.
Imports ESRI.ArcGIS.Geodatabase
Imports ArcObjectsStandIn

Namespace ESRI.ArcGIS.ArcMapUI
    ''' <summary>
    ''' Shows the rows of a layer's feature class or a standalone table in a read-only grid, and
    ''' keeps shown windows in a shared list that FindViaLayer searches. The Application,
    ''' ShowSelected, TableSelectionAction and ShowAliasNamesInColumnHeadings setters have empty
    ''' bodies, so, unlike ArcMap, where ShowSelected limits the window to selected records, none of
    ''' them changes what is shown.
    ''' </summary>
    Public Class TableWindow
        Inherits Form
        Implements ITableWindow2
        Private Shared ReadOnly OpenWindows As New List(Of TableWindow)
        Private ReadOnly m_grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Private m_layer As ESRI.ArcGIS.Carto.ILayer
        Private m_table As StandInTable

        Public Sub New()
            Size = New Drawing.Size(640, 360)
            Controls.Add(m_grid)
        End Sub

        Public Function FindViaLayer(ByVal layer As ESRI.ArcGIS.Carto.ILayer) As ITableWindow Implements ITableWindow2.FindViaLayer
            Return OpenWindows.Find(Function(w) w.m_layer Is layer)
        End Function
        Public WriteOnly Property Layer() As ESRI.ArcGIS.Carto.ILayer Implements ITableWindow2.Layer
            Set(ByVal value As ESRI.ArcGIS.Carto.ILayer)
                m_layer = value
                m_table = DirectCast(DirectCast(value, ESRI.ArcGIS.Carto.IFeatureLayer).FeatureClass, StandInTable)
                Text = "Attributes of " & value.Name
            End Set
        End Property
        Public WriteOnly Property StandaloneTable() As ESRI.ArcGIS.Carto.IStandaloneTable Implements ITableWindow2.StandaloneTable
            Set(ByVal value As ESRI.ArcGIS.Carto.IStandaloneTable)
                m_table = DirectCast(value.Table, StandInTable)
                Text = value.Name
            End Set
        End Property
        Public WriteOnly Property Application() As ESRI.ArcGIS.Framework.IApplication Implements ITableWindow2.Application
            Set(ByVal value As ESRI.ArcGIS.Framework.IApplication)
            End Set
        End Property
        Public WriteOnly Property ShowSelected() As Boolean Implements ITableWindow2.ShowSelected
            Set(ByVal value As Boolean)
            End Set
        End Property
        Public WriteOnly Property TableSelectionAction() As ESRI.ArcGIS.GeoDatabaseUI.esriTableSelectionActions Implements ITableWindow2.TableSelectionAction
            Set(ByVal value As ESRI.ArcGIS.GeoDatabaseUI.esriTableSelectionActions)
            End Set
        End Property
        Public WriteOnly Property ShowAliasNamesInColumnHeadings() As Boolean Implements ITableWindow2.ShowAliasNamesInColumnHeadings
            Set(ByVal value As Boolean)
            End Set
        End Property
        Public Shadows Sub Show(ByVal visible As Boolean) Implements ITableWindow2.Show
            If Not OpenWindows.Contains(Me) Then OpenWindows.Add(Me)
            Refresh()
            If visible Then MyBase.Show() Else Hide()
        End Sub
        Public Overrides Sub Refresh() Implements ITableWindow2.Refresh
            Dim view As Data.DataView = m_table.Data.DefaultView
            If m_table.IsFeatureClass Then view = New Data.DataView(m_table.Data.Copy()) : view.Table.Columns.Remove("Shape")
            m_grid.DataSource = view
            MyBase.Refresh()
        End Sub
        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            OpenWindows.Remove(Me)
            MyBase.OnFormClosed(e)
        End Sub
    End Class

    Public Class TableWindowClass
        Inherits TableWindow
    End Class
End Namespace

Namespace ESRI.ArcGIS.GeoDatabaseUI
    ''' <summary>
    ''' Writes an expression's value into a field for each row of a cursor: a number, a quoted
    ''' string, or an expression over [FIELD] names (evaluated by System.Data).
    ''' </summary>
    Public Class Calculator
        Implements ICalculator
        Private m_cursor As ICursor
        Private m_expression As String
        Private m_field As String

        Public WriteOnly Property Cursor() As ICursor Implements ICalculator.Cursor
            Set(ByVal value As ICursor)
                m_cursor = value
            End Set
        End Property
        Public WriteOnly Property Expression() As String Implements ICalculator.Expression
            Set(ByVal value As String)
                m_expression = value
            End Set
        End Property
        Public WriteOnly Property Field() As String Implements ICalculator.Field
            Set(ByVal value As String)
                m_field = value
            End Set
        End Property
        Public Function Calculate() As ICursor Implements ICalculator.Calculate
            Dim index As Integer = m_cursor.FindField(m_field)
            If index < 0 Then Throw New Runtime.InteropServices.COMException("Field not found: " & m_field)
            Dim row As StandInRow = m_cursor.NextRow()
            If row Is Nothing Then Return m_cursor
            ' One scratch table of the row's attribute columns, with the expression as a computed column.
            Dim scratch As New Data.DataTable
            For Each column As Data.DataColumn In row.Source.Table.Columns
                If column.DataType IsNot GetType(Object) Then scratch.Columns.Add(column.ColumnName, column.DataType)
            Next
            ' System.Data evaluates the expression after double quotes become single quotes,
            ' unlike ArcMap's calculator, which runs VBScript or Python, so only System.Data
            ' expression syntax works here.
            Dim result As Data.DataColumn = scratch.Columns.Add("__result", GetType(Object), m_expression.Replace("""", "'"))
            While row IsNot Nothing
                scratch.Rows.Clear()
                Dim values As Data.DataRow = scratch.NewRow()
                For Each column As Data.DataColumn In scratch.Columns
                    If column IsNot result Then values(column.ColumnName) = row.Value(row.Source.Table.Columns.IndexOf(column.ColumnName))
                Next
                scratch.Rows.Add(values)
                row.Value(index) = values(result)
                m_cursor.UpdateRow(row)
                row = m_cursor.NextRow()
            End While
            Return m_cursor
        End Function
    End Class

    ''' <summary>Writes the named shapefile's features that the selection set holds (by their IDs) to a new shapefile.</summary>
    Public Class ExportOperation
        Implements IExportOperation
        ''' <summary>
        ''' outGeometryDef and hWnd are ignored and both datasets are read as shapefiles, whereas
        ''' ArcObjects takes the output geometry definition from outGeometryDef.
        ''' </summary>
        Public Sub ExportFeatureClass(ByVal inputName As IDatasetName, ByVal queryFilter As IQueryFilter, ByVal selectionSet As ISelectionSet, ByVal outGeometryDef As Object, ByVal outputName As Object, ByVal hWnd As Integer) Implements IExportOperation.ExportFeatureClass
            Dim source As StandInTable = StandInTable.Open(IO.Path.Combine(inputName.WorkspaceName.PathName, inputName.Name & ".shp"))
            Dim selection As New StandInSelectionSet(source, DirectCast(selectionSet, StandInSelectionSet).OIDs)
            Dim target As StandInTable = StandInTable.Create(IO.Path.Combine(outputName.WorkspaceName.PathName, outputName.Name & ".shp"), selection.Table.Fields)
            For Each row As Data.DataRow In selection.Rows(queryFilter)
                target.AddRow(target.Data.Rows.Count, row.ItemArray.Skip(1).ToArray())
            Next
            target.Save()
        End Sub
    End Class
End Namespace
