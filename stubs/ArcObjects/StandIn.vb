' Stand-in for the objects behind ArcObjects' shapefile workspace: dBASE tables and shapefile
' feature classes held in memory and written back to disk on every change (NetTopologySuite reads
' and writes the files; System.Data evaluates where clauses). Geometry is NetTopologySuite's.
Imports System.Data
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NTSGeometry = NetTopologySuite.Geometries.Geometry

Namespace ArcObjectsStandIn

    ''' <summary>A folder seen as a workspace of shapefiles and dBASE tables.</summary>
    Public Class FolderWorkspace
        Implements IWorkspace, IFeatureWorkspace, ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace, IDataset
        Private ReadOnly m_path As String

        Public Sub New(ByVal folder As String)
            m_path = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar)
        End Sub
        Public ReadOnly Property PathName() As String Implements IWorkspace.PathName
            Get
                Return m_path
            End Get
        End Property
        ''' <summary>The folder's shapefiles and dBASE tables, named only: their rows are not read.</summary>
        Public ReadOnly Property Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Get
                ' Any datasetType gives every shapefile and dBASE table in the folder here, unlike
                ' ArcObjects, which enumerates only the datasets of the requested type.
                Dim tables = Directory.GetFiles(m_path, "*.dbf").Where(Function(f) Not File.Exists(Path.ChangeExtension(f, ".shp")))
                Return New DatasetList(Directory.GetFiles(m_path, "*.shp").Concat(tables).Select(Function(f) New StandInTable(f)))
            End Get
        End Property
        Private Class DatasetList
            Implements IEnumDataset
            Private ReadOnly m_items As Queue(Of IDataset)
            Sub New(ByVal items As IEnumerable(Of IDataset))
                m_items = New Queue(Of IDataset)(items)
            End Sub
            Public Function [Next]() As IDataset Implements IEnumDataset.Next
                Return If(m_items.Count = 0, Nothing, m_items.Dequeue())
            End Function
        End Class

        Private Function FilePath(ByVal name As String, ByVal extension As String) As String
            If Not Path.HasExtension(name) OrElse Not Path.GetExtension(name).Equals(extension, StringComparison.OrdinalIgnoreCase) Then name &= extension
            Return Path.Combine(m_path, name)
        End Function
        Public Function OpenTable(ByVal name As String) As ITable Implements IFeatureWorkspace.OpenTable
            If Path.GetExtension(name).Equals(".shp", StringComparison.OrdinalIgnoreCase) Then Return OpenFeatureClass(name)
            Return StandInTable.Open(FilePath(name, ".dbf"))
        End Function
        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Return StandInTable.Open(FilePath(name, ".shp"))
        End Function
        Public Function CreateTable(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal ConfigKeyword As String) As ITable Implements IFeatureWorkspace.CreateTable
            Return StandInTable.Create(FilePath(name, ".dbf"), fields)
        End Function
        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As Object, ByVal EXTCLSID As Object, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Return StandInTable.Create(FilePath(name, ".shp"), fields)
        End Function

        Public Function OpenRasterDataset(ByVal name As String) As IRasterDataset Implements ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace.OpenRasterDataset
            Return StandInRaster.Open(Path.Combine(m_path, name))
        End Function

        Public ReadOnly Property Name() As String Implements IDataset.Name, IDataset.BrowseName
            Get
                Return Path.GetFileName(m_path)
            End Get
        End Property
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property FullName() As Object Implements IDataset.FullName
            Get
                Return New WorkspaceName With {.PathName = m_path}
            End Get
        End Property
        Public ReadOnly Property CanCopy() As Boolean Implements IDataset.CanCopy, IDataset.CanDelete
            Get
                Return False
            End Get
        End Property
        Public Function Copy(ByVal copyName As String, ByVal copyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Throw New NotImplementedException("FolderWorkspace.Copy")
        End Function
        Public Sub Delete() Implements IDataset.Delete
            Throw New NotImplementedException("FolderWorkspace.Delete")
        End Sub
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            Throw New NotImplementedException("FolderWorkspace.Rename")
        End Sub
    End Class

    ''' <summary>
    ''' A dBASE table, or a shapefile's feature class when it has a Shape field. Fields and rows are
    ''' kept in a DataTable whose columns stand in the order of the fields: the object ID first, then
    ''' the shape (feature classes only), then the attributes.
    ''' </summary>
    Public Class StandInTable
        Implements ITable, IFeatureClass, IDataset, IGeoDataset, ISchemaLock
        Friend ReadOnly FieldSet As New Fields
        Friend ReadOnly Data As New DataTable
        Private m_file As String
        Private m_nextOID As Integer
        Private Shared ReadOnly FileExtensions As String() = {".shp", ".shx", ".dbf", ".prj", ".cpg"}

        ''' <summary>The table of a file, with its ID (and shape) field only: Open and Create read or make the rest.</summary>
        Friend Sub New(ByVal file As String)
            m_file = Path.GetFullPath(file)
            AddColumn(New Field With {.Name = If(IsFeatureClass, "FID", "OID"), .Type = esriFieldType.esriFieldTypeOID})
            If IsFeatureClass Then AddColumn(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry})
        End Sub

        Friend ReadOnly Property IsFeatureClass() As Boolean
            Get
                Return Path.GetExtension(m_file).Equals(".shp", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>Opens a .shp or .dbf file.</summary>
        Public Shared Function Open(ByVal file As String) As StandInTable
            If Not IO.File.Exists(file) Then Throw New Runtime.InteropServices.COMException("Dataset not found: " & file)
            Dim table As New StandInTable(file)
            If table.IsFeatureClass Then
                Using reader = Shapefile.OpenRead(file)
                    table.ReadRows(reader.Fields, Function() reader.Read(), Function() reader.Geometry)
                End Using
            Else
                Using reader As New DbfReader(file)
                    table.ReadRows(reader.Fields, Function() reader.Read(), Nothing)
                End Using
            End If
            Return table
        End Function

        Private Sub ReadRows(ByVal dbfFields As DbfFieldCollection, ByVal readNext As Func(Of Boolean), ByVal shape As Func(Of NTSGeometry))
            For i As Integer = 0 To dbfFields.Count - 1
                AddColumn(ToField(dbfFields(i)))
            Next
            Dim first As Integer = Data.Columns.Count - dbfFields.Count
            While readNext()
                Dim row As DataRow = Data.NewRow()
                row(0) = m_nextOID
                m_nextOID += 1
                If shape IsNot Nothing Then row(1) = shape()
                For i As Integer = 0 To dbfFields.Count - 1
                    row(first + i) = If(dbfFields(i).Value, Data.Columns(first + i).DefaultValue)
                Next
                Data.Rows.Add(row)
            End While
        End Sub

        ''' <summary>Creates a .shp or .dbf file with the given fields, replacing any file of that name.</summary>
        Public Shared Function Create(ByVal file As String, ByVal fields As IFields) As StandInTable
            DeleteFiles(file)
            Dim table As New StandInTable(file)
            For i As Integer = 0 To fields.FieldCount - 1
                Dim f As IField = fields.Field(i)
                If f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry Then table.AddColumn(DirectCast(f, Field).Clone())
            Next
            table.Save()
            Return table
        End Function

        Private Shared Sub DeleteFiles(ByVal file As String)
            Dim stem As String = Path.ChangeExtension(file, Nothing)
            For Each ext As String In FileExtensions
                If Path.GetExtension(file).Equals(".dbf", StringComparison.OrdinalIgnoreCase) AndAlso ext <> ".dbf" AndAlso ext <> ".cpg" Then Continue For
                If IO.File.Exists(stem & ext) Then IO.File.Delete(stem & ext)
            Next
        End Sub

        Private Sub AddColumn(ByVal f As Field)
            If f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry AndAlso f.Name.Length > 10 Then f.Name = f.Name.Substring(0, 10)
            Dim columnType As Type
            Select Case f.Type
                Case esriFieldType.esriFieldTypeSmallInteger : columnType = GetType(Short)
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID : columnType = GetType(Integer)
                Case esriFieldType.esriFieldTypeSingle : columnType = GetType(Single)
                Case esriFieldType.esriFieldTypeDouble : columnType = GetType(Double)
                Case esriFieldType.esriFieldTypeDate : columnType = GetType(DateTime)
                Case esriFieldType.esriFieldTypeGeometry : columnType = GetType(Object)
                Case Else : columnType = GetType(String)
            End Select
            ' A dBASE number field holds no null: an empty one is 0, in the rows there already too.
            Dim column As New DataColumn(f.Name, columnType)
            If f.Type <> esriFieldType.esriFieldTypeOID AndAlso {GetType(Short), GetType(Integer), GetType(Single), GetType(Double)}.Contains(columnType) Then column.DefaultValue = 0
            Data.Columns.Add(column)
            FieldSet.AddField(f)
        End Sub

        Private Shared Function ToField(ByVal dbf As DbfField) As Field
            Dim f As New Field With {.Name = dbf.Name, .Precision = dbf.Length, .Scale = dbf.NumericScale}
            If TypeOf dbf Is DbfCharacterField OrElse TypeOf dbf Is DbfLogicalField Then
                f.Type = esriFieldType.esriFieldTypeString : f.Length = dbf.Length : f.Precision = 0
            ElseIf TypeOf dbf Is DbfDateField Then
                f.Type = esriFieldType.esriFieldTypeDate
            ElseIf TypeOf dbf Is DbfFloatField Then
                f.Type = esriFieldType.esriFieldTypeSingle
            ElseIf dbf.NumericScale > 0 Then
                f.Type = esriFieldType.esriFieldTypeDouble
            Else
                f.Type = If(dbf.Length <= 5, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger)
            End If
            Return f
        End Function

        Private Shared Function ToDbfField(ByVal f As Field) As DbfField
            Dim width As Integer = f.Precision
            Select Case f.Type
                Case esriFieldType.esriFieldTypeSmallInteger
                    Return New DbfNumericInt32Field(f.Name, If(width > 0, Math.Min(width, 10), 5))
                Case esriFieldType.esriFieldTypeInteger
                    Return New DbfNumericInt32Field(f.Name, If(width > 0, Math.Min(width, 10), 9))
                Case esriFieldType.esriFieldTypeSingle
                    ' dBASE numbers are at most 20 characters wide: half of them at most go to decimals.
                    width = If(width > 0, Math.Min(width, 20), 13)
                    Return New DbfFloatField(f.Name, width, Math.Min(If(f.Scale > 0, f.Scale, 6), width \ 2))
                Case esriFieldType.esriFieldTypeDouble
                    width = If(width > 0, Math.Min(width, 20), 19)
                    Return New DbfNumericDoubleField(f.Name, width, Math.Min(If(f.Scale > 0, f.Scale, 11), width \ 2))
                Case esriFieldType.esriFieldTypeDate
                    Return DbfField.Create(f.Name, GetType(DateTime))
                Case Else
                    ' A text field's width is its Length alone: Precision is for numbers.
                    width = If(f.Length > 0, f.Length, 50)
                    Return New DbfCharacterField(f.Name, Math.Min(width, 254))
            End Select
        End Function

        Private Shared Function ToDbfValue(ByVal value As Object, ByVal dbf As DbfField) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
            If TypeOf dbf Is DbfNumericInt32Field Then Return Convert.ToInt32(value)
            If TypeOf dbf Is DbfCharacterField Then Return Convert.ToString(value)
            If TypeOf dbf Is DbfDateField Then Return Convert.ToDateTime(value)
            Return Convert.ToDouble(value)
        End Function

        ''' <summary>Writes the table back to its file(s).</summary>
        Friend Sub Save()
            Dim attributes As New List(Of Integer)
            For i As Integer = 0 To FieldSet.FieldCount - 1
                If FieldSet.List(i).Type <> esriFieldType.esriFieldTypeOID AndAlso FieldSet.List(i).Type <> esriFieldType.esriFieldTypeGeometry Then attributes.Add(i)
            Next
            Dim dbfFields As DbfField() = attributes.Select(Function(i) ToDbfField(FieldSet.List(i))).ToArray()
            If IsFeatureClass Then
                DeleteFiles(m_file)
                ' Every shapefile is written with the polygon shape type here, whatever geometry
                ' its rows hold. ArcObjects keeps the shape type the feature class was created or
                ' opened with.
                Using writer = Shapefile.OpenWrite(m_file, New Shapefiles.Writers.ShapefileWriterOptions(NetTopologySuite.IO.Esri.ShapeType.Polygon, dbfFields))
                    For Each row As DataRow In Data.Rows
                        writer.Geometry = If(IsDBNull(row(1)), Nothing, DirectCast(row(1), NTSGeometry))
                        For k As Integer = 0 To attributes.Count - 1
                            writer.Fields(k).Value = ToDbfValue(row(attributes(k)), dbfFields(k))
                        Next
                        writer.Write()
                    Next
                End Using
            Else
                Using writer As New DbfWriter(m_file, dbfFields, Text.Encoding.UTF8)
                    For Each row As DataRow In Data.Rows
                        For k As Integer = 0 To attributes.Count - 1
                            writer.Fields(k).Value = ToDbfValue(row(attributes(k)), dbfFields(k))
                        Next
                        writer.Write()
                    Next
                End Using
            End If
        End Sub

        ''' <summary>The rows a query filter's where clause picks (all rows for Nothing or an empty clause).</summary>
        Friend Function SelectRows(ByVal filter As IQueryFilter) As DataRow()
            If filter Is Nothing OrElse String.IsNullOrEmpty(filter.WhereClause) Then Return Data.Select()
            Return Data.Select(filter.WhereClause)
        End Function
        Friend Function SelectOIDs(ByVal filter As IQueryFilter) As List(Of Integer)
            Return SelectRows(filter).Select(Function(r) CInt(r(0))).ToList()
        End Function

        ''' <summary>Writes a row's changed values (and a new row itself) into the table and saves it.</summary>
        Friend Sub StoreRow(ByVal row As StandInRow)
            If row.Source.RowState = DataRowState.Detached Then
                row.Source(0) = m_nextOID
                m_nextOID += 1
                Data.Rows.Add(row.Source)
            End If
            For Each change In row.Changes
                row.Source(change.Key) = If(change.Value Is Nothing OrElse IsDBNull(change.Value), Data.Columns(change.Key).DefaultValue, change.Value)
            Next
            row.Changes.Clear()
            Save()
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ITable.Fields, IFeatureClass.Fields
            Get
                Return FieldSet
            End Get
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements ITable.FindField, IFeatureClass.FindField
            Return FieldSet.FindField(name)
        End Function
        Public Sub AddField(ByVal field As IField) Implements ITable.AddField, IFeatureClass.AddField
            If FindField(field.Name) >= 0 Then Throw New Runtime.InteropServices.COMException("Field already exists: " & field.Name)
            AddColumn(DirectCast(field, Field).Clone())
            Save()
        End Sub
        Public Sub DeleteField(ByVal field As IField) Implements ITable.DeleteField, IFeatureClass.DeleteField
            Dim index As Integer = FindField(field.Name)
            If index < 0 Then Throw New Runtime.InteropServices.COMException("Field not found: " & field.Name)
            Data.Columns.RemoveAt(index)
            FieldSet.List.RemoveAt(index)
            Save()
        End Sub
        Public Function CreateRow() As IRow Implements ITable.CreateRow
            Return New StandInRow(Me, Data.NewRow())
        End Function
        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return New StandInRow(Me, Data.NewRow())
        End Function
        Public Function GetRow(ByVal OID As Integer) As IRow Implements ITable.GetRow
            Dim found As DataRow() = Data.Select(Data.Columns(0).ColumnName & " = " & OID)
            If found.Length = 0 Then Throw New Runtime.InteropServices.COMException("No row with ID " & OID)
            Return New StandInRow(Me, found(0))
        End Function
        Public Function RowCount(ByVal filter As IQueryFilter) As Integer Implements ITable.RowCount, IFeatureClass.FeatureCount
            Return SelectRows(filter).Length
        End Function
        Public Function SearchRows(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search
            Return New StandInCursor(Me, SelectRows(filter))
        End Function
        ''' <summary>
        ''' Recycling is ignored here, so each NextFeature gives a new row object. A recycling
        ''' cursor in ArcObjects reuses one row object. The same cursor serves as the update cursor.
        ''' </summary>
        Public Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search, IFeatureClass.Update
            Return New StandInCursor(Me, SelectRows(filter))
        End Function
        ''' <summary>
        ''' useBuffering is ignored here, so each InsertFeature saves the whole file at once. A
        ''' buffering insert cursor in ArcObjects holds rows until Flush or the cursor's release
        ''' writes them.
        ''' </summary>
        Public Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New StandInCursor(Me, New DataRow() {})
        End Function
        ''' <summary>
        ''' selType, selOption and selectionContainer are ignored here. The set is always a list of
        ''' object IDs, unlike ArcObjects, which honours the requested selection type and option.
        ''' </summary>
        Public Function [Select](ByVal filter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements IFeatureClass.Select
            Return New StandInSelectionSet(Me, SelectOIDs(filter))
        End Function
        Public ReadOnly Property ShapeType() As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                ' This is a fixed polygon type in this stub, even for a point or line shapefile.
                ' ArcObjects reports the feature class's actual geometry type.
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property
        Public ReadOnly Property FeatureType() As esriFeatureType Implements IFeatureClass.FeatureType
            Get
                Return esriFeatureType.esriFTSimple
            End Get
        End Property
        Public ReadOnly Property ShapeFieldName() As String Implements IFeatureClass.ShapeFieldName
            Get
                Return "Shape"
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IDataset.Name, IDataset.BrowseName, IObjectClass.AliasName
            Get
                Return Path.GetFileNameWithoutExtension(m_file)
            End Get
        End Property
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return New FolderWorkspace(Path.GetDirectoryName(m_file))
            End Get
        End Property
        Public ReadOnly Property FullName() As Object Implements IDataset.FullName
            Get
                Return New FeatureClassName With {.Name = Name, .WorkspaceName = New WorkspaceName With {.PathName = Path.GetDirectoryName(m_file)}}
            End Get
        End Property

        ''' <summary>Adds a row with the given object ID and attribute values; Save writes it.</summary>
        Friend Sub AddRow(ByVal oid As Integer, ByVal values As Object())
            Dim row As DataRow = Data.NewRow()
            row(0) = oid
            For i As Integer = 0 To values.Length - 1
                row(Data.Columns.Count - values.Length + i) = values(i)
            Next
            Data.Rows.Add(row)
            m_nextOID = Math.Max(m_nextOID, oid + 1)
        End Sub
        Public ReadOnly Property CanCopy() As Boolean Implements IDataset.CanCopy, IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        ''' <summary>Copies the table's files into another folder under a new name and opens the copy.</summary>
        Public Function Copy(ByVal copyName As String, ByVal copyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Dim target As String = Path.Combine(copyWorkspace.PathName, copyName & Path.GetExtension(m_file))
            For Each ext As String In FileExtensions
                If IO.File.Exists(Path.ChangeExtension(m_file, ext)) Then IO.File.Copy(Path.ChangeExtension(m_file, ext), Path.ChangeExtension(target, ext), True)
            Next
            Return Open(target)
        End Function
        Public Sub Delete() Implements IDataset.Delete
            DeleteFiles(m_file)
        End Sub
        ''' <summary>Gives the table's files a new name in their folder.</summary>
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            Dim target As String = Path.Combine(Path.GetDirectoryName(m_file), name & Path.GetExtension(m_file))
            For Each ext As String In FileExtensions
                If IO.File.Exists(Path.ChangeExtension(m_file, ext)) Then IO.File.Move(Path.ChangeExtension(m_file, ext), Path.ChangeExtension(target, ext))
            Next
            m_file = target
        End Sub
        ''' <summary>
        ''' This stub takes no lock and never fails. ArcObjects changes the schema lock and raises
        ''' an error when another holder's lock conflicts with the one requested.
        ''' </summary>
        Public Sub ChangeSchemaLock(ByVal schemaLock As esriSchemaLock) Implements ISchemaLock.ChangeSchemaLock
        End Sub
    End Class

    ''' <summary>A row or feature of a table; its changes reach the table on Store or through a cursor.</summary>
    Public Class StandInRow
        Implements IFeature, IFeatureBuffer
        Private ReadOnly m_table As StandInTable
        Friend ReadOnly Source As DataRow
        Friend ReadOnly Changes As New Dictionary(Of Integer, Object)

        Friend Sub New(ByVal table As StandInTable, ByVal source As DataRow)
            m_table = table
            Me.Source = source
        End Sub
        Public Property Value(ByVal index As Integer) As Object Implements IRow.Value, IFeatureBuffer.Value
            Get
                If Changes.ContainsKey(index) Then Return Changes(index)
                Return Source(index)
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is GeometryShape Then value = DirectCast(value, GeometryShape).Geometry
                Changes(index) = value
            End Set
        End Property
        Public ReadOnly Property Fields() As IFields Implements IRow.Fields
            Get
                Return m_table.Fields
            End Get
        End Property
        Public ReadOnly Property OID() As Integer Implements IRow.OID
            Get
                Return CInt(Source(0))
            End Get
        End Property
        Public Sub Store() Implements IRow.Store
            m_table.StoreRow(Me)
        End Sub
        Public Property Shape() As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                Dim g As Object = Value(1)
                Return If(IsDBNull(g) OrElse g Is Nothing, Nothing, New GeometryShape(DirectCast(g, NTSGeometry)))
            End Get
            Set(ByVal value As IGeometry)
                Me.Value(1) = value
            End Set
        End Property
        Public ReadOnly Property ShapeCopy() As IGeometry Implements IFeature.ShapeCopy
            Get
                ' This gives a wrapper around the same geometry object as Shape. In ArcObjects,
                ' ShapeCopy is an independent clone that changes to the feature's shape do not
                ' touch.
                Return Shape
            End Get
        End Property
    End Class

    ''' <summary>A search, update or insert cursor over a fixed list of rows.</summary>
    Public Class StandInCursor
        Implements ICursor, IFeatureCursor
        Private ReadOnly m_table As StandInTable
        Private ReadOnly m_rows As DataRow()
        Private m_next As Integer

        Friend Sub New(ByVal table As StandInTable, ByVal rows As DataRow())
            m_table = table
            m_rows = rows
        End Sub
        Public Function NextRow() As IRow Implements ICursor.NextRow
            Return NextFeature()
        End Function
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            While m_next < m_rows.Length
                m_next += 1
                If m_rows(m_next - 1).RowState <> DataRowState.Detached Then Return New StandInRow(m_table, m_rows(m_next - 1))
            End While
            Return Nothing
        End Function
        Public Function FindField(ByVal name As String) As Integer Implements ICursor.FindField, IFeatureCursor.FindField
            Return m_table.FindField(name)
        End Function
        Public ReadOnly Property Fields() As IFields Implements ICursor.Fields, IFeatureCursor.Fields
            Get
                Return m_table.Fields
            End Get
        End Property
        Public Sub UpdateRow(ByVal row As IRow) Implements ICursor.UpdateRow
            m_table.StoreRow(DirectCast(row, StandInRow))
        End Sub
        Public Sub UpdateFeature(ByVal feature As IFeature) Implements IFeatureCursor.UpdateFeature
            m_table.StoreRow(DirectCast(feature, StandInRow))
        End Sub
        Public Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            ' A buffer may be inserted again with other values, so each insert stores a copy.
            Dim source As StandInRow = DirectCast(buffer, StandInRow)
            Dim copy As New StandInRow(m_table, m_table.Data.NewRow())
            copy.Source.ItemArray = source.Source.ItemArray
            For Each change In source.Changes
                copy.Changes(change.Key) = change.Value
            Next
            m_table.StoreRow(copy)
            Return copy.OID
        End Function
        ''' <summary>
        ''' This does nothing here because each insert has already been saved. ArcObjects writes the
        ''' buffered rows at this point.
        ''' </summary>
        Public Sub Flush() Implements ICursor.Flush, IFeatureCursor.Flush
        End Sub
    End Class

    ''' <summary>A set of object IDs of one table.</summary>
    Public Class StandInSelectionSet
        Implements ISelectionSet2
        Friend ReadOnly Table As StandInTable
        Friend ReadOnly OIDs As List(Of Integer)

        Friend Sub New(ByVal table As StandInTable, ByVal oids As List(Of Integer))
            Me.Table = table
            Me.OIDs = oids
        End Sub
        ''' <summary>The selected rows the filter's where clause picks.</summary>
        Friend Function Rows(ByVal filter As IQueryFilter) As DataRow()
            Dim ids As New HashSet(Of Integer)(OIDs)
            Return Table.SelectRows(filter).Where(Function(r) ids.Contains(CInt(r(0)))).ToArray()
        End Function
        Public ReadOnly Property Count() As Integer Implements ISelectionSet.Count
            Get
                Return OIDs.Count
            End Get
        End Property
        Public Sub Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor) Implements ISelectionSet.Search, ISelectionSet2.Update
            Cursor = New StandInCursor(Table, Rows(filter))
        End Sub
    End Class

    ''' <summary>A relationship of an origin feature class to a table, by a key field in each, as a join shows it.</summary>
    Public Class StandInRelationship
        Implements IRelationshipClass
        Friend Origin, Destination As StandInTable
        Friend OriginKey, DestinationKey As String

        ''' <summary>
        ''' The origin's features, each with the attributes of the first table row of the same key
        ''' (empty where none matches), as a temporary shapefile; a table field whose name is taken
        ''' gets "_1".
        ''' </summary>
        Friend Function Joined() As StandInTable
            Dim fields As New Fields
            For Each f As Field In Origin.FieldSet.List.Concat(Destination.FieldSet.List)
                Dim copy As Field = f.Clone()
                If fields.FindField(copy.Name) >= 0 Then copy.Name &= "_1"
                fields.AddField(copy)
            Next
            Dim result As StandInTable = StandInTable.Create(Path.Combine(StandInRaster.TempFolder(), StandInRaster.TempName("j") & ".shp"), fields)
            Dim originIndex As Integer = Origin.FindField(OriginKey), destinationIndex As Integer = Destination.FindField(DestinationKey)
            For Each feature As DataRow In Origin.Data.Rows
                Dim match As DataRow = Destination.Data.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Convert.ToString(r(destinationIndex)) = Convert.ToString(feature(originIndex)))
                Dim attributes As IEnumerable(Of Object) = If(match Is Nothing, Enumerable.Repeat(Of Object)(DBNull.Value, Destination.Data.Columns.Count - 1), match.ItemArray.Skip(1))
                result.AddRow(CInt(feature(0)), feature.ItemArray.Skip(1).Concat(attributes).ToArray())
            Next
            result.Save()
            Return result
        End Function
    End Class

    ''' <summary>A polygon (or any other geometry) as the geometry interfaces the code casts it to.</summary>
    Public Class GeometryShape
        Implements IGeometry, IPolygon, IPolygon4, IArea, ICurve, ITopologicalOperator2, IPoint
        Public Geometry As NTSGeometry

        Public Sub New(ByVal geometry As NTSGeometry)
            Me.Geometry = geometry
        End Sub
        ''' <summary>
        ''' The assigned spatial reference is dropped here, unlike ArcObjects, which stores it on
        ''' the geometry.
        ''' </summary>
        Public WriteOnly Property SpatialReference() As ISpatialReference Implements IGeometry.SpatialReference
            Set(ByVal value As ISpatialReference)
            End Set
        End Property
        ''' <summary>
        ''' This does nothing here. ArcObjects rounds the coordinates to the spatial reference's
        ''' resolution.
        ''' </summary>
        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
        End Sub
        Public WriteOnly Property IsKnownSimple() As Boolean Implements ITopologicalOperator2.IsKnownSimple
            Set(ByVal value As Boolean)
            End Set
        End Property
        Public Sub Simplify() Implements ITopologicalOperator2.Simplify
            Geometry = Geometry.Buffer(0)
        End Sub
        Public Function Buffer(ByVal distance As Double) As IGeometry Implements ITopologicalOperator2.Buffer
            Return New GeometryShape(Geometry.Buffer(distance))
        End Function
        Public ReadOnly Property ExteriorRingCount() As Integer Implements IPolygon.ExteriorRingCount
            Get
                Return If(Geometry.IsEmpty, 0, Geometry.NumGeometries)
            End Get
        End Property
        Public ReadOnly Property ConnectedComponentBag() As IGeometryBag Implements IPolygon4.ConnectedComponentBag
            Get
                Return New GeometryBag(Enumerable.Range(0, ExteriorRingCount).Select(Function(i) Geometry.GetGeometryN(i)))
            End Get
        End Property
        Public ReadOnly Property Area() As Double Implements IArea.Area
            Get
                Return Geometry.Area
            End Get
        End Property
        Public ReadOnly Property Centroid() As IPoint Implements IArea.Centroid
            Get
                Return New GeometryShape(Geometry.Centroid)
            End Get
        End Property
        Public ReadOnly Property Length() As Double Implements ICurve.Length
            Get
                Return Geometry.Length
            End Get
        End Property
        Public ReadOnly Property X() As Double Implements IPoint.X
            Get
                Return Geometry.Coordinate.X
            End Get
        End Property
        Public ReadOnly Property Y() As Double Implements IPoint.Y
            Get
                Return Geometry.Coordinate.Y
            End Get
        End Property
    End Class

    ''' <summary>The parts of a polygon, handed out one at a time.</summary>
    Public Class GeometryBag
        Implements IGeometryBag, IEnumGeometry
        Private ReadOnly m_parts As Queue(Of NTSGeometry)
        Friend Sub New(ByVal parts As IEnumerable(Of NTSGeometry))
            m_parts = New Queue(Of NTSGeometry)(parts)
        End Sub
        Public Function [Next]() As IGeometry Implements IEnumGeometry.Next
            Return If(m_parts.Count = 0, Nothing, New GeometryShape(m_parts.Dequeue()))
        End Function
    End Class
End Namespace
