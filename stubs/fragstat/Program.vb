' Replacement for FRAGSTATS, as the Patch Grid forms run it: 18 positional arguments, of which it
' reads 1 (the float grid .flt), 2 (the output base name), 3 (cell size in metres), 4 (edge depth in
' metres), 6 and 7 (rows, columns), 8 (NoData), 13 (the share of the landscape border counted as
' edge) and 14 ("y" for 8 neighbours, else 4). It writes <base>.class (one row per class, TYPE the
' integer class value) and <base>.land (one row), each a header line "LID [TYPE] ..." and then
' space-separated values, "." where a value does not exist.
' It computes: CA, TA, %LAND, NP, MPS, PSSD, PSCV, TE, ED, MSI, AWMSI, MPFD, AWMPFD, TCA, CAD,
' MCA2, CASD2, CACV2, TCAI, and at landscape level SHDI and SHEI. Areas are in hectares, edges in
' metres; shape index 0.25 p / sqrt(a) and fractal dimension 2 ln(0.25 p) / ln(a) (p in m, a in m2);
' a core cell has only cells of its patch within the edge depth (a square window of that many
' cells); MCA2, CASD2 and CACV2 are over the disjunct core areas, CAD is their number per 100 ha.
' Other FRAGSTATS metrics are left out of the headers.
Imports System.Globalization
Imports System.IO

Module Program
    Private Rows, Cols As Integer
    Private Values As Single(,)
    Private CellSize, Depth, BorderShare As Double
    Private Eight As Boolean

    Function Main(ByVal args As String()) As Integer
        Dim culture As CultureInfo = CultureInfo.CurrentCulture
        CellSize = Double.Parse(args(2), culture)
        Depth = If(Double.TryParse(args(3), NumberStyles.Float, culture, Depth), Depth, CellSize)
        Rows = CInt(args(5))
        Cols = CInt(args(6))
        Dim noData As Single = CSng(Double.Parse(args(7), culture))
        BorderShare = If(Double.TryParse(args(12), NumberStyles.Float, culture, BorderShare), BorderShare, 1)
        Eight = args(13).Trim().ToLower() = "y"

        Dim bytes As Byte() = File.ReadAllBytes(args(0))
        Values = New Single(Rows - 1, Cols - 1) {}
        For i As Integer = 0 To Rows * Cols - 1
            Dim v As Single = BitConverter.ToSingle(bytes, i * 4)
            Values(i \ Cols, i Mod Cols) = If(v = noData, Single.NaN, v)
        Next

        Dim lid As String = Path.GetFileName(args(1)).Replace(" ", "_")
        Dim patches As List(Of Patch) = FindPatches()
        Dim totalArea As Double = patches.Sum(Function(p) p.Area)
        Dim classes = patches.GroupBy(Function(p) p.ClassValue).OrderBy(Function(g) g.Key).ToList()

        Dim classLines As New List(Of String) From {"LID TYPE CA TA %LAND NP MPS PSSD PSCV TE ED MSI AWMSI MPFD AWMPFD TCA CAD MCA2 CASD2 CACV2 TCAI"}
        For Each group In classes
            classLines.Add(lid & " " & CInt(group.Key) & " " & Format(group.Sum(Function(p) p.Area) / 10000) & " " & Format(totalArea / 10000) & " " &
                           Format(100 * group.Sum(Function(p) p.Area) / totalArea) & " " & Metrics(group.ToList(), ClassEdge(group.Key), totalArea))
        Next
        File.WriteAllLines(args(1) & ".class", classLines)

        Dim shdi As Double = -classes.Sum(Function(g) g.Sum(Function(p) p.Area) / totalArea * Math.Log(g.Sum(Function(p) p.Area) / totalArea))
        Dim shei As String = If(classes.Count > 1, Format(shdi / Math.Log(classes.Count)), ".")
        File.WriteAllLines(args(1) & ".land", {"LID TA NP MPS PSSD PSCV TE ED MSI AWMSI MPFD AWMPFD TCA CAD MCA2 CASD2 CACV2 TCAI SHDI SHEI",
                                               lid & " " & Format(totalArea / 10000) & " " & Metrics(patches, LandscapeEdge(), totalArea) & " " & Format(shdi) & " " & shei})
        Return 0
    End Function

    Private Class Patch
        Public ClassValue As Single
        Public Cells As New List(Of Integer())
        Public Perimeter As Double
        Public CoreAreas As New List(Of Double)
        Public ReadOnly Property Area() As Double
            Get
                Return Cells.Count * CellSize * CellSize
            End Get
        End Property
    End Class

    Private Function Format(ByVal value As Double) As String
        Return If(Double.IsNaN(value) OrElse Double.IsInfinity(value), ".", value.ToString("0.####", CultureInfo.InvariantCulture))
    End Function

    ''' <summary>NP MPS PSSD PSCV TE ED MSI AWMSI MPFD AWMPFD TCA CAD MCA2 CASD2 CACV2 TCAI of a set of patches.</summary>
    Private Function Metrics(ByVal patches As List(Of Patch), ByVal edge As Double, ByVal totalArea As Double) As String
        Dim areas As Double() = patches.Select(Function(p) p.Area / 10000).ToArray()
        Dim mps As Double = areas.Average()
        Dim pssd As Double = Math.Sqrt(areas.Sum(Function(a) (a - mps) ^ 2) / areas.Length)
        Dim shape As Double() = patches.Select(Function(p) 0.25 * p.Perimeter / Math.Sqrt(p.Area)).ToArray()
        Dim fractal As Double() = patches.Select(Function(p) 2 * Math.Log(0.25 * p.Perimeter) / Math.Log(p.Area)).ToArray()
        Dim weight As Double() = patches.Select(Function(p) p.Area / patches.Sum(Function(q) q.Area)).ToArray()
        Dim cores As Double() = patches.SelectMany(Function(p) p.CoreAreas).Select(Function(a) a / 10000).ToArray()
        Dim tca As Double = cores.Sum()
        Dim mca As Double = If(cores.Length = 0, Double.NaN, cores.Average())
        Dim casd As Double = If(cores.Length = 0, Double.NaN, Math.Sqrt(cores.Sum(Function(a) (a - mca) ^ 2) / cores.Length))
        Return String.Join(" ", {Format(patches.Count), Format(mps), Format(pssd), Format(100 * pssd / mps), Format(edge), Format(edge / (totalArea / 10000)),
                                 Format(shape.Average()), Format(shape.Zip(weight, Function(s, w) s * w).Sum()),
                                 Format(fractal.Average()), Format(fractal.Zip(weight, Function(f, w) f * w).Sum()),
                                 Format(tca), Format(100 * cores.Length / (totalArea / 10000)), Format(mca), Format(casd), Format(100 * casd / mca),
                                 Format(100 * tca / areas.Sum())})
    End Function

    Private Function Inside(ByVal row As Integer, ByVal col As Integer) As Boolean
        Return row >= 0 AndAlso col >= 0 AndAlso row < Rows AndAlso col < Cols AndAlso Not Single.IsNaN(Values(row, col))
    End Function

    Private ReadOnly Sides As Integer()() = {New Integer() {-1, 0}, New Integer() {1, 0}, New Integer() {0, -1}, New Integer() {0, 1}}

    ''' <summary>Edge of a class: sides shared with another class, and the border's share of sides on the landscape's edge.</summary>
    Private Function ClassEdge(ByVal value As Single) As Double
        Dim edge As Double = 0
        For row As Integer = 0 To Rows - 1
            For col As Integer = 0 To Cols - 1
                If Values(row, col) <> value Then Continue For
                For Each d In Sides
                    If Not Inside(row + d(0), col + d(1)) Then
                        edge += BorderShare * CellSize
                    ElseIf Values(row + d(0), col + d(1)) <> value Then
                        edge += CellSize
                    End If
                Next
            Next
        Next
        Return edge
    End Function

    ''' <summary>Edge of the landscape: each side between two classes once, and the border's share of its sides.</summary>
    Private Function LandscapeEdge() As Double
        Dim edge As Double = 0
        For row As Integer = 0 To Rows - 1
            For col As Integer = 0 To Cols - 1
                If Not Inside(row, col) Then Continue For
                For Each d In Sides
                    If Not Inside(row + d(0), col + d(1)) Then
                        edge += BorderShare * CellSize
                    ElseIf Values(row + d(0), col + d(1)) <> Values(row, col) Then
                        edge += CellSize / 2
                    End If
                Next
            Next
        Next
        Return edge
    End Function

    ''' <summary>Cells of one value connected through 4 or 8 neighbours (as the mask allows), as lists of row, column pairs.</summary>
    Private Function Components(ByVal member As Func(Of Integer, Integer, Boolean)) As List(Of List(Of Integer()))
        Dim seen(Rows - 1, Cols - 1) As Boolean
        Dim found As New List(Of List(Of Integer()))
        For row As Integer = 0 To Rows - 1
            For col As Integer = 0 To Cols - 1
                If seen(row, col) OrElse Not member(row, col) Then Continue For
                Dim cells As New List(Of Integer())
                Dim pending As New Stack(Of Integer())
                pending.Push({row, col})
                seen(row, col) = True
                While pending.Count > 0
                    Dim cell As Integer() = pending.Pop()
                    cells.Add(cell)
                    For dr As Integer = -1 To 1
                        For dc As Integer = -1 To 1
                            If (dr = 0 AndAlso dc = 0) OrElse (Not Eight AndAlso dr <> 0 AndAlso dc <> 0) Then Continue For
                            Dim r As Integer = cell(0) + dr, c As Integer = cell(1) + dc
                            If r >= 0 AndAlso c >= 0 AndAlso r < Rows AndAlso c < Cols AndAlso Not seen(r, c) AndAlso member(r, c) AndAlso Values(r, c) = Values(row, col) Then
                                seen(r, c) = True
                                pending.Push({r, c})
                            End If
                        Next
                    Next
                End While
                found.Add(cells)
            Next
        Next
        Return found
    End Function

    Private Function FindPatches() As List(Of Patch)
        Dim patches As New List(Of Patch)
        Dim window As Integer = CInt(Math.Ceiling(Depth / CellSize - 0.000001))
        For Each cells In Components(AddressOf Inside)
            Dim patch As New Patch With {.ClassValue = Values(cells(0)(0), cells(0)(1))}
            patch.Cells = cells
            Dim inPatch As New HashSet(Of Long)(cells.Select(Function(c) CLng(c(0)) * Cols + c(1)))
            patch.Perimeter = cells.Sum(Function(c) Sides.Count(Function(d) Not inPatch.Contains(CLng(c(0) + d(0)) * Cols + c(1) + d(1)) OrElse c(1) + d(1) < 0 OrElse c(1) + d(1) >= Cols)) * CellSize
            Dim isCore = Function(r As Integer, c As Integer) As Boolean
                             If Not inPatch.Contains(CLng(r) * Cols + c) Then Return False
                             For dr As Integer = -window To window
                                 For dc As Integer = -window To window
                                     If c + dc < 0 OrElse c + dc >= Cols OrElse Not inPatch.Contains(CLng(r + dr) * Cols + c + dc) Then Return False
                                 Next
                             Next
                             Return True
                         End Function
            patch.CoreAreas = Components(isCore).Select(Function(core) core.Count * CellSize * CellSize).ToList()
            patches.Add(patch)
        Next
        Return patches
    End Function
End Module
