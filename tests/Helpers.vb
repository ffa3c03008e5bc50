' Test helpers: data written for a test, the host stand-in with it loaded, and the answers to the
' modal dialogs a job opens on its way.
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields

Public Module Helpers
    Private ReadOnly Factory As New GeometryFactory()

    Public Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "patchtests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A polygon from x,y pairs; each further array is a hole.</summary>
    Public Function Polygon(ByVal shell As Double(), ParamArray holes As Double()()) As Geometry
        Return Factory.CreatePolygon(Ring(shell), holes.Select(AddressOf Ring).ToArray())
    End Function
    Public Function Square(ByVal x As Double, ByVal y As Double, ByVal side As Double) As Geometry
        Return Polygon({x, y, x, y + side, x + side, y + side, x + side, y, x, y})
    End Function
    Private Function Ring(ByVal xy As Double()) As LinearRing
        Return Factory.CreateLinearRing(Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToArray())
    End Function

    ''' <summary>Writes a polygon shapefile; each row is the shape followed by the values of the fields.</summary>
    Public Function WriteShapefile(ByVal file As String, ByVal fields As DbfField(), ParamArray rows As Object()()) As String
        Using writer = Shapefile.OpenWrite(file, New Shapefiles.Writers.ShapefileWriterOptions(ShapeType.Polygon, fields))
            For Each row As Object() In rows
                writer.Geometry = row(0)
                For i As Integer = 0 To fields.Length - 1
                    writer.Fields(i).Value = row(i + 1)
                Next
                writer.Write()
            Next
        End Using
        Return file
    End Function

    ''' <summary>The values of one field of a dBASE file, in row order.</summary>
    Public Function ReadColumn(ByVal dbfFile As String, ByVal field As String) As List(Of Object)
        Dim values As New List(Of Object)
        Using reader As New DbfReader(dbfFile)
            While reader.Read()
                values.Add(reader.Fields(field).Value)
            End While
        End Using
        Return values
    End Function

    ''' <summary>The host stand-in with the files added to its map and the first one selected in the table of contents.</summary>
    Public Function HostWith(ParamArray files As String()) As HostApplication
        Dim host As New HostApplication
        Dim first As ILayer = Nothing
        For Each file As String In files
            Dim layer As ILayer = host.AddData(file)
            If first Is Nothing Then first = layer
        Next
        DirectCast(host.Document, MxDocument).SelectedItem = first
        Return host
    End Function
End Module

''' <summary>
''' Answers the modal dialogs a job opens, in order: a timer on the test's thread looks for the next
''' open form each answer accepts and hands it over. Each answer returns True once it has dealt with
''' a form. What the message boxes said is kept in Seen.
''' </summary>
Public Class Dialogs
    Implements IDisposable
    Private ReadOnly m_timer As New Timer With {.Interval = 100}
    Private ReadOnly m_answers As Queue(Of Func(Of Form, Boolean))
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ParamArray answers As Func(Of Form, Boolean)())
        m_answers = New Queue(Of Func(Of Form, Boolean))(answers)
        AddHandler m_timer.Tick, AddressOf Tick
        m_timer.Start()
    End Sub

    Public ReadOnly Property Unanswered() As Integer
        Get
            Return m_answers.Count
        End Get
    End Property

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If m_answers.Count = 0 OrElse Not form.Visible Then Exit For
            Seen.Add(form.Text & ": " & MessageText(form))
            If m_answers.Peek()(form) Then m_answers.Dequeue()
        Next
    End Sub

    ''' <summary>A message box's text (Mono draws it rather than putting it in a label).</summary>
    Private Shared Function MessageText(ByVal form As Form) As String
        Dim field = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(form)))
    End Function

    ''' <summary>Clicks the button with this caption on whatever form is open.</summary>
    Public Shared Function Click(ByVal caption As String) As Func(Of Form, Boolean)
        Return Function(form) Press(form, caption)
    End Function

    ''' <summary>Fills the form (when it is of the given type), then clicks the button.</summary>
    Public Shared Function Fill(Of T As Form)(ByVal action As Action(Of T), ByVal caption As String) As Func(Of Form, Boolean)
        Return Function(form)
                   If Not TypeOf form Is T Then Return False
                   action(DirectCast(form, T))
                   Return Press(form, caption)
               End Function
    End Function

    Private Shared Function Press(ByVal container As Control, ByVal caption As String) As Boolean
        For Each control As Control In container.Controls
            If TypeOf control Is Button AndAlso control.Text.Replace("&", "") = caption Then
                DirectCast(control, Button).PerformClick()
                Return True
            End If
            If Press(control, caption) Then Return True
        Next
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
    End Sub
End Class
