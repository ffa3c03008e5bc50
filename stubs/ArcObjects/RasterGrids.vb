' Stand-in for ArcObjects' raster datasets: an ESRI ASCII grid, with a value attribute table
' (Value, Count and any fields added) as a dBASE file when its values are integers. A dataset saved
' under a name (GRID, TIFF or IMAGINE alike) is a folder holding grid.asc and vat.dbf; a plain .asc
' keeps its table beside it as <file>.vat.dbf. Operation results are saved in a temporary folder.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geometry

Namespace ArcObjectsStandIn

    Public Class Envelope
        Implements IEnvelope
        Public XMin, YMin, XMax, YMax As Double
    End Class

    Public Class Pnt
        Implements IPnt
        Public Property X() As Double Implements IPnt.X
        Public Property Y() As Double Implements IPnt.Y
    End Class

    ''' <summary>A raster, its single band and its dataset in one object.</summary>
    Public Class StandInRaster
        Implements IRaster, IGeoDataset, IRasterBandCollection, IRasterBand, IRasterProps, IRasterDataset, ITemporaryDataset
        Public Const NoData As Double = Double.NaN
        Public Cols, Rows As Integer
        Public XMin, YMin, CellSize As Double
        Public Values As Double(,)
        Public IsInteger As Boolean
        Public Vat As StandInTable
        Public Location As String

        ''' <summary>A raster of NoData cells over the extent.</summary>
        Public Shared Function Blank(ByVal extent As Envelope, ByVal cellSize As Double, ByVal isInteger As Boolean) As StandInRaster
            Dim r As New StandInRaster With {.XMin = extent.XMin, .YMin = extent.YMin, .CellSize = cellSize, .IsInteger = isInteger,
                .Cols = CInt(Math.Round((extent.XMax - extent.XMin) / cellSize)), .Rows = CInt(Math.Round((extent.YMax - extent.YMin) / cellSize))}
            r.Values = New Double(r.Rows - 1, r.Cols - 1) {}
            For row As Integer = 0 To r.Rows - 1
                For col As Integer = 0 To r.Cols - 1
                    r.Values(row, col) = NoData
                Next
            Next
            Return r
        End Function

        ''' <summary>Opens a raster: a dataset folder, or an .asc file.</summary>
        Public Shared Function Open(ByVal location As String) As StandInRaster
            Dim grid As String = If(Directory.Exists(location), Path.Combine(location, "grid.asc"), location)
            If Not File.Exists(grid) Then Throw New Runtime.InteropServices.COMException("Raster dataset not found: " & location)
            Dim header As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            Dim tokens As New List(Of String)
            For Each line As String In File.ReadAllLines(grid)
                Dim parts As String() = line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If parts.Length = 2 AndAlso Char.IsLetter(parts(0)(0)) Then
                    header(parts(0)) = Double.Parse(parts(1), Globalization.CultureInfo.InvariantCulture)
                Else
                    tokens.AddRange(parts)
                End If
            Next
            Dim r As New StandInRaster With {.Location = location, .Cols = CInt(header("ncols")), .Rows = CInt(header("nrows")), .CellSize = header("cellsize"),
                .XMin = If(header.ContainsKey("xllcorner"), header("xllcorner"), header("xllcenter") - header("cellsize") / 2),
                .YMin = If(header.ContainsKey("yllcorner"), header("yllcorner"), header("yllcenter") - header("cellsize") / 2),
                .IsInteger = tokens.All(Function(t) Not t.Contains(".") AndAlso Not t.ToLower().Contains("e"))}
            Dim missing As Double = If(header.ContainsKey("nodata_value"), header("nodata_value"), -9999)
            r.Values = New Double(r.Rows - 1, r.Cols - 1) {}
            For i As Integer = 0 To r.Rows * r.Cols - 1
                Dim v As Double = Double.Parse(tokens(i), Globalization.CultureInfo.InvariantCulture)
                r.Values(i \ r.Cols, i Mod r.Cols) = If(v = missing, NoData, v)
            Next
            If r.IsInteger Then
                Dim vat As String = VatFile(location)
                r.Vat = If(File.Exists(vat), StandInTable.Open(vat), r.BuildVat(vat))
            End If
            Return r
        End Function

        Private Shared Function VatFile(ByVal location As String) As String
            Return If(Directory.Exists(location), Path.Combine(location, "vat.dbf"), location & ".vat.dbf")
        End Function

        ''' <summary>A value attribute table of the raster's values: Value and Count.</summary>
        Private Function BuildVat(ByVal file As String) As StandInTable
            Dim fields As New Fields
            fields.AddField(New Field With {.Name = "Value", .Type = esriFieldType.esriFieldTypeInteger})
            fields.AddField(New Field With {.Name = "Count", .Type = esriFieldType.esriFieldTypeInteger})
            Dim table As StandInTable = StandInTable.Create(file, fields)
            For Each group In Cells().Where(Function(v) Not Double.IsNaN(v)).GroupBy(Function(v) v).OrderBy(Function(g) g.Key)
                table.AddRow(table.Data.Rows.Count, {CInt(group.Key), group.Count()})
            Next
            table.Save()
            Return table
        End Function

        Private Iterator Function Cells() As IEnumerable(Of Double)
            For Each v As Double In Values
                Yield v
            Next
        End Function

        Public Function CentreX(ByVal col As Integer) As Double
            Return XMin + (col + 0.5) * CellSize
        End Function
        Public Function CentreY(ByVal row As Integer) As Double
            Return YMin + (Rows - row - 0.5) * CellSize
        End Function
        ''' <summary>The value of the cell holding the point; NoData outside the raster.</summary>
        Public Function ValueAt(ByVal x As Double, ByVal y As Double) As Double
            Dim col As Integer = CInt(Math.Floor((x - XMin) / CellSize))
            Dim row As Integer = Rows - 1 - CInt(Math.Floor((y - YMin) / CellSize))
            If col < 0 OrElse row < 0 OrElse col >= Cols OrElse row >= Rows Then Return NoData
            Return Values(row, col)
        End Function

        Public ReadOnly Property Extent() As Envelope
            Get
                Return New Envelope With {.XMin = XMin, .YMin = YMin, .XMax = XMin + Cols * CellSize, .YMax = YMin + Rows * CellSize}
            End Get
        End Property

        ''' <summary>A new raster on the same cells, each value worked out from the old one (and the cell's centre).</summary>
        Public Function Apply(ByVal f As Func(Of Double, Double, Double, Double), ByVal asInteger As Boolean) As StandInRaster
            Dim r As StandInRaster = Blank(Extent, CellSize, asInteger)
            For row As Integer = 0 To Rows - 1
                For col As Integer = 0 To Cols - 1
                    r.Values(row, col) = f(Values(row, col), CentreX(col), CentreY(row))
                Next
            Next
            Return r.SaveAs(TempFolder(), TempName("r"))
        End Function
        Public Function Apply(ByVal f As Func(Of Double, Double), ByVal asInteger As Boolean) As StandInRaster
            Return Apply(Function(v, x, y) If(Double.IsNaN(v), NoData, f(v)), asInteger)
        End Function

        ''' <summary>A short unique name for a dataset in the temporary folder.</summary>
        Friend Shared Function TempName(ByVal prefix As String) As String
            Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
        End Function

        Friend Shared Function TempFolder() As String
            Dim folder As String = Path.Combine(Path.GetTempPath(), "rasters")
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>Saves the cells (and the value attribute table, built when missing) as a dataset folder, and opens it.</summary>
        Public Function SaveAs(ByVal folder As String, ByVal name As String) As StandInRaster
            Dim target As String = Path.Combine(folder, name)
            If Directory.Exists(target) Then Directory.Delete(target, True)
            Directory.CreateDirectory(target)
            Dim text As New Text.StringBuilder
            text.AppendLine("ncols " & Cols).AppendLine("nrows " & Rows)
            text.AppendLine("xllcorner " & XMin.ToString("R", Globalization.CultureInfo.InvariantCulture))
            text.AppendLine("yllcorner " & YMin.ToString("R", Globalization.CultureInfo.InvariantCulture))
            text.AppendLine("cellsize " & CellSize.ToString("R", Globalization.CultureInfo.InvariantCulture)).AppendLine("NODATA_value -9999")
            For row As Integer = 0 To Rows - 1
                Dim cells(Cols - 1) As String
                For col As Integer = 0 To Cols - 1
                    Dim v As Double = Values(row, col)
                    cells(col) = If(Double.IsNaN(v), "-9999", If(IsInteger, CLng(v).ToString(), v.ToString("0.0###########", Globalization.CultureInfo.InvariantCulture)))
                Next
                text.AppendLine(String.Join(" ", cells))
            Next
            File.WriteAllText(Path.Combine(target, "grid.asc"), text.ToString())
            If Vat IsNot Nothing Then Vat.Copy("vat", New FolderWorkspace(target))
            Return Open(target)
        End Function

        ''' <summary>Connected regions of equal values (4 or 8 neighbours), numbered 1.. in scan order, with a LINK field holding each region's value.</summary>
        Public Function RegionGroup(ByVal eight As Boolean) As StandInRaster
            Dim r As StandInRaster = Blank(Extent, CellSize, True)
            Dim links As New List(Of Double)
            For row As Integer = 0 To Rows - 1
                For col As Integer = 0 To Cols - 1
                    If Double.IsNaN(Values(row, col)) OrElse Not Double.IsNaN(r.Values(row, col)) Then Continue For
                    links.Add(Values(row, col))
                    Dim pending As New Stack(Of Integer())
                    pending.Push({row, col})
                    r.Values(row, col) = links.Count
                    While pending.Count > 0
                        Dim cell As Integer() = pending.Pop()
                        For Each d In Neighbours(eight)
                            Dim nr As Integer = cell(0) + d(0), nc As Integer = cell(1) + d(1)
                            If nr >= 0 AndAlso nc >= 0 AndAlso nr < Rows AndAlso nc < Cols AndAlso Values(nr, nc) = Values(row, col) AndAlso Double.IsNaN(r.Values(nr, nc)) Then
                                r.Values(nr, nc) = links.Count
                                pending.Push({nr, nc})
                            End If
                        Next
                    End While
                Next
            Next
            r = r.SaveAs(TempFolder(), TempName("g"))
            r.Vat.AddField(New Field With {.Name = "Link", .Type = esriFieldType.esriFieldTypeInteger})
            Dim cursor As ICursor = r.Vat.SearchRows(Nothing, False)
            Dim vatRow As IRow = cursor.NextRow()
            While vatRow IsNot Nothing
                vatRow.Value(3) = CInt(links(CInt(vatRow.Value(1)) - 1))
                cursor.UpdateRow(vatRow)
                vatRow = cursor.NextRow()
            End While
            Return r
        End Function

        Private Shared Iterator Function Neighbours(ByVal eight As Boolean) As IEnumerable(Of Integer())
            For dr As Integer = -1 To 1
                For dc As Integer = -1 To 1
                    If (dr <> 0 OrElse dc <> 0) AndAlso (eight OrElse dr = 0 OrElse dc = 0) Then Yield {dr, dc}
                Next
            Next
        End Function

        ''' <summary>One row per zone, its ID the zone value: Value, Area (cells times cell area) and Perimeter (cell sides not shared with the zone).</summary>
        Public Function ZonalGeometry() As StandInTable
            Dim fields As New Fields
            For Each name As String In {"Value", "Area", "Perimeter"}
                fields.AddField(New Field With {.Name = name, .Type = If(name = "Value", esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble)})
            Next
            Dim area As New SortedDictionary(Of Integer, Double), perimeter As New Dictionary(Of Integer, Double)
            For row As Integer = 0 To Rows - 1
                For col As Integer = 0 To Cols - 1
                    If Double.IsNaN(Values(row, col)) Then Continue For
                    Dim zone As Integer = CInt(Values(row, col))
                    If Not area.ContainsKey(zone) Then area(zone) = 0 : perimeter(zone) = 0
                    area(zone) += CellSize * CellSize
                    For Each d In Neighbours(False)
                        Dim nr As Integer = row + d(0), nc As Integer = col + d(1)
                        If nr < 0 OrElse nc < 0 OrElse nr >= Rows OrElse nc >= Cols OrElse Values(nr, nc) <> zone Then perimeter(zone) += CellSize
                    Next
                Next
            Next
            Dim table As StandInTable = StandInTable.Create(Path.Combine(TempFolder(), TempName("z") & ".dbf"), fields)
            For Each zone As Integer In area.Keys
                table.AddRow(zone, {zone, area(zone), perimeter(zone)})
            Next
            table.Save()
            Return table
        End Function

        ''' <summary>
        ''' One row per zone holding cells of this raster (a cell's zone is the first feature covering
        ''' its centre): the zone's field value, then COUNT, AREA, MIN, MAX, RANGE, MEAN, STD, SUM,
        ''' VARIETY, MAJORITY, MINORITY and MEDIAN (the upper middle value for an even count) of its
        ''' cells' values, NoData cells left out.
        ''' </summary>
        Public Function ZonalStatistics(ByVal zones As FeatureClassDescriptor) As StandInTable
            Dim fields As New Fields
            fields.AddField(zones.Field.Clone())
            For Each name As String In {"COUNT", "AREA", "MIN", "MAX", "RANGE", "MEAN", "STD", "SUM", "VARIETY", "MAJORITY", "MINORITY", "MEDIAN"}
                fields.AddField(New Field With {.Name = name, .Type = esriFieldType.esriFieldTypeDouble})
            Next
            Dim cells As New Dictionary(Of Object, List(Of Double))
            For row As Integer = 0 To Rows - 1
                For col As Integer = 0 To Cols - 1
                    If Double.IsNaN(Values(row, col)) Then Continue For
                    Dim zone As Object = zones.ZoneAt(CentreX(col), CentreY(row))
                    If zone Is Nothing Then Continue For
                    If Not cells.ContainsKey(zone) Then cells(zone) = New List(Of Double)
                    cells(zone).Add(Values(row, col))
                Next
            Next
            Dim table As StandInTable = StandInTable.Create(Path.Combine(TempFolder(), TempName("z") & ".dbf"), fields)
            For Each zone In cells
                Dim v As List(Of Double) = zone.Value.OrderBy(Function(x) x).ToList()
                Dim byCount = v.GroupBy(Function(x) x).OrderBy(Function(g) g.Count()).ToList()
                Dim mean As Double = v.Average()
                table.AddRow(table.Data.Rows.Count, {zone.Key, v.Count, v.Count * CellSize * CellSize, v.First(), v.Last(), v.Last() - v.First(), mean,
                    Math.Sqrt(v.Average(Function(x) (x - mean) ^ 2)), v.Sum(), byCount.Count, byCount.Last().Key, byCount.First().Key, v(v.Count \ 2)})
            Next
            table.Save()
            Return table
        End Function

        ''' <summary>
        ''' Item returns this same raster for every index, in range or not, while ArcObjects returns
        ''' the band at that index and fails past the band count.
        ''' </summary>
        Public ReadOnly Property Item(ByVal index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            Get
                Return Me
            End Get
        End Property
        ''' <summary>The datasets appended as further bands, for Combine.</summary>
        Public ReadOnly Bands As New List(Of StandInRaster)
        Public Sub AppendBands(ByVal bands As Object) Implements IRasterBandCollection.AppendBands
            Me.Bands.Add(DirectCast(bands, StandInRaster))
        End Sub

        ''' <summary>
        ''' One value (1.. in scan order) per distinct combination of the inputs' values on the first
        ''' input's cells, NoData where any input has none; the table has a column per input.
        ''' </summary>
        Public Shared Function Combine(ByVal inputs As List(Of StandInRaster)) As StandInRaster
            Dim first As StandInRaster = inputs(0)
            Dim combinations As New List(Of String)
            Dim r As StandInRaster = first.Apply(Function(v, x, y)
                                                     Dim key As Double() = inputs.Select(Function(i) i.ValueAt(x, y)).ToArray()
                                                     If key.Any(AddressOf Double.IsNaN) Then Return NoData
                                                     Dim text As String = String.Join(" ", key)
                                                     If Not combinations.Contains(text) Then combinations.Add(text)
                                                     Return combinations.IndexOf(text) + 1
                                                 End Function, True)
            For Each input As StandInRaster In inputs
                r.Vat.AddField(New Field With {.Name = input.Name, .Type = esriFieldType.esriFieldTypeInteger})
            Next
            Dim cursor As ICursor = r.Vat.SearchRows(Nothing, False)
            Dim row As IRow = cursor.NextRow()
            While row IsNot Nothing
                Dim values As String() = combinations(CInt(row.Value(1)) - 1).Split(" "c)
                For i As Integer = 0 To inputs.Count - 1
                    row.Value(3 + i) = CInt(CDbl(values(i)))
                Next
                cursor.UpdateRow(row)
                row = cursor.NextRow()
            End While
            Return r
        End Function
        Public ReadOnly Property RasterDataset() As IRasterDataset Implements IRasterBand.RasterDataset
            Get
                Return Me
            End Get
        End Property
        Public Sub HasTable(ByRef hasTable As Boolean) Implements IRasterBand.HasTable
            hasTable = Vat IsNot Nothing
        End Sub
        Public ReadOnly Property AttributeTable() As ITable Implements IRasterBand.AttributeTable
            Get
                Return Vat
            End Get
        End Property
        Public ReadOnly Property Height() As Integer Implements IRasterProps.Height
            Get
                Return Rows
            End Get
        End Property
        Public ReadOnly Property Width() As Integer Implements IRasterProps.Width
            Get
                Return Cols
            End Get
        End Property
        Public ReadOnly Property MeanCellSize() As IPnt Implements IRasterProps.MeanCellSize
            Get
                Return New Pnt With {.X = CellSize, .Y = CellSize}
            End Get
        End Property
        Public Function CreateDefaultRaster() As IRaster Implements IRasterDataset.CreateDefaultRaster
            Return Me
        End Function

        Public ReadOnly Property Name() As String Implements IDataset.Name, IDataset.BrowseName
            Get
                Return If(Directory.Exists(Location), Path.GetFileName(Location), Path.GetFileNameWithoutExtension(Location))
            End Get
        End Property
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return New FolderWorkspace(Path.GetDirectoryName(Location))
            End Get
        End Property
        Public ReadOnly Property FullName() As Object Implements IDataset.FullName
            Get
                ' FullName throws here, where ArcObjects returns the dataset's name object.
                Throw New NotImplementedException("StandInRaster.FullName")
            End Get
        End Property
        Public ReadOnly Property CanCopy() As Boolean Implements IDataset.CanCopy, IDataset.CanDelete
            Get
                Return True
            End Get
        End Property
        Public Function Copy(ByVal copyName As String, ByVal copyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Return SaveAs(copyWorkspace.PathName, copyName)
        End Function
        Public Function MakePermanentAs(ByVal name As String, ByVal workspace As IWorkspace, ByVal format As String) As IDataset Implements ITemporaryDataset.MakePermanentAs
            Return SaveAs(workspace.PathName, name)
        End Function
        Public Sub Delete() Implements IDataset.Delete
            If Directory.Exists(Location) Then Directory.Delete(Location, True) Else File.Delete(Location)
        End Sub
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            ' Rename throws instead of renaming the dataset as ArcObjects does.
            Throw New NotImplementedException("StandInRaster.Rename")
        End Sub
    End Class

    ''' <summary>The settings of a raster operation: cell size, extent and mask, set from a raster or given.</summary>
    Public Class AnalysisEnvironment
        Implements IRasterAnalysisEnvironment
        Protected CellSize As Double
        Protected Extent As Envelope

        ''' <summary>
        ''' envType is ignored, so esriRasterEnvMinOf and esriRasterEnvMaxOf take the provider's
        ''' cell size, or 0 when the provider is Nothing through CDbl. ArcObjects instead uses the
        ''' smallest or largest cell size among the operation's inputs.
        ''' </summary>
        Public Sub SetCellSize(ByVal envType As esriRasterEnvSettingEnum, ByVal cellSizeProvider As Object) Implements IRasterAnalysisEnvironment.SetCellSize
            CellSize = If(TypeOf cellSizeProvider Is StandInRaster, DirectCast(cellSizeProvider, StandInRaster).CellSize, CDbl(cellSizeProvider))
        End Sub
        Public Sub GetCellSize(ByVal envType As esriRasterEnvSettingEnum, ByRef cellSize As Double) Implements IRasterAnalysisEnvironment.GetCellSize
            cellSize = Me.CellSize
        End Sub
        ''' <summary>
        ''' envType is ignored here too, so a Nothing provider leaves Extent as Nothing and
        ''' ToRasterDataset falls back to the features' extent. ArcObjects instead uses the
        ''' intersection or the union of the inputs for esriRasterEnvMinOf and esriRasterEnvMaxOf.
        ''' </summary>
        Public Sub SetExtent(ByVal envType As esriRasterEnvSettingEnum, ByVal extentProvider As Object) Implements IRasterAnalysisEnvironment.SetExtent
            Extent = If(TypeOf extentProvider Is StandInRaster, DirectCast(extentProvider, StandInRaster).Extent, DirectCast(extentProvider, Envelope))
        End Sub
        Public Sub GetExtent(ByVal envType As esriRasterEnvSettingEnum, ByRef extent As IEnvelope) Implements IRasterAnalysisEnvironment.GetExtent
            extent = Me.Extent
        End Sub
        ''' <summary>
        ''' Mask is only stored, and no operation in this stub reads it, whereas ArcObjects
        ''' restricts operation outputs to the mask's cells.
        ''' </summary>
        Public Property Mask() As IGeoDataset Implements IRasterAnalysisEnvironment.Mask
        ''' <summary>
        ''' Results built through Apply, RegionGroup and the zonal tables are saved under the
        ''' temporary rasters folder, whatever this property holds; ArcObjects writes operation
        ''' outputs to OutWorkspace.
        ''' </summary>
        Public Property OutWorkspace() As IWorkspace = New FolderWorkspace(Path.GetTempPath()) Implements IRasterAnalysisEnvironment.OutWorkspace
        Public Property OutSpatialReference() As ISpatialReference Implements IRasterAnalysisEnvironment.OutSpatialReference
        Public Property DefaultOutputRasterPrefix() As String Implements IRasterAnalysisEnvironment.DefaultOutputRasterPrefix
        Public Property DefaultOutputVectorPrefix() As String Implements IRasterAnalysisEnvironment.DefaultOutputVectorPrefix
        Public Property VerifyType() As Object Implements IRasterAnalysisEnvironment.VerifyType
    End Class
End Namespace
