' Replacement for hex.exe, the hexagon generator CreateHexCommand runs:
'   hex <input with ".s" written "_Z"> <output path without .shp> <log path> <area in hectares> <offset 0-1>
' It writes a polygon shapefile of regular hexagons of that area covering the input's extent, the
' grid shifted by the offset (a share of a hexagon's width and row height), and writes its status
' as the first character of the log: 0 input not readable, 1 hexagon larger than the extent,
' 2 output not writable, 5 more than 10,000,000 hexagons, 7 success.
Imports System.IO
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields

Module Program
    Function Main(ByVal args As String()) As Integer
        Dim status As Integer = Run(args)
        File.WriteAllText(args(2), CStr(status))
        Return If(status = 7, 0, 1)
    End Function

    Private Function Run(ByVal args As String()) As Integer
        Dim input As String = args(0).Replace("_Z", ".s")
        If Not File.Exists(input) Then input = args(0).Replace("_Z", ".S")
        Dim extent As Envelope
        Try
            extent = New Envelope()
            For Each shape As Geometry In Shapefile.ReadAllGeometries(input)
                extent.ExpandToInclude(shape.EnvelopeInternal)
            Next
        Catch ex As Exception
            Return 0
        End Try

        Dim area As Double = CDbl(args(3)) * 10000
        Dim offset As Double = CDbl(args(4))
        If area > extent.Area Then Return 1
        ' A regular hexagon, pointed at top and bottom: area = 3 * sqrt(3) / 2 * side ^ 2.
        Dim side As Double = Math.Sqrt(2 * area / (3 * Math.Sqrt(3)))
        Dim width As Double = Math.Sqrt(3) * side
        Dim rowHeight As Double = 1.5 * side
        Dim x0 As Double = extent.MinX - offset * width
        Dim y0 As Double = extent.MinY - offset * rowHeight
        Dim rows As Integer = CInt(Math.Ceiling((extent.MaxY + side - y0) / rowHeight)) + 1
        Dim columns As Integer = CInt(Math.Ceiling((extent.MaxX + width - x0) / width)) + 1
        If CLng(rows) * columns > 10000000 Then Return 5

        Dim factory As New GeometryFactory()
        Dim bounds As Geometry = factory.ToGeometry(extent)
        Dim hexagons As New List(Of Polygon)
        For row As Integer = 0 To rows - 1
            For column As Integer = 0 To columns - 1
                Dim cx As Double = x0 + column * width + If(row Mod 2 = 1, width / 2, 0)
                Dim cy As Double = y0 + row * rowHeight
                Dim corners = Enumerable.Range(0, 7).Select(Function(k) New Coordinate(cx + side * Math.Cos(Math.PI * (90 - 60 * (k Mod 6)) / 180), cy + side * Math.Sin(Math.PI * (90 - 60 * (k Mod 6)) / 180))).ToArray()
                Dim hexagon As Polygon = factory.CreatePolygon(corners)
                ' A hexagon that only touches the extent can overlap it by rounding error: a real
                ' overlap is more than a billionth of a hexagon.
                If hexagon.Intersection(bounds).Area > area * 0.000000001 Then hexagons.Add(hexagon)
            Next
        Next

        Try
            Using writer = Shapefile.OpenWrite(args(1) & ".shp", New Shapefiles.Writers.ShapefileWriterOptions(ShapeType.Polygon, New DbfNumericInt32Field("HEX_ID")))
                For i As Integer = 0 To hexagons.Count - 1
                    writer.Geometry = hexagons(i)
                    writer.Fields(0).Value = i + 1
                    writer.Write()
                Next
            End Using
        Catch ex As Exception
            Return 2
        End Try
        Return 7
    End Function
End Module
