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

    ''' <summary>Closes the attribute table windows a job left open.</summary>
    Public Sub CloseTableWindows()
        Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f Is ESRI.ArcGIS.ArcMapUI.TableWindow).ToList().ForEach(Sub(f) f.Close())
    End Sub

    ''' <summary>Runs the action with the user's application-data folder (ini file, sample data) moved to the folder.</summary>
    Public Sub InConfigHome(ByVal folder As String, ByVal action As Action)
        Dim configHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder)
        Try
            action()
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", configHome)
        End Try
    End Sub

    ''' <summary>The host stand-in's main window with the files added to its map and the first one selected in the table of contents.</summary>
    Public Function HostWith(ParamArray files As String()) As HostApplication
        Dim window As New MainForm(files)
        Dim map As IMap = DirectCast(window.Host.Document, MxDocument).FocusMap
        If map.LayerCount > 0 Then DirectCast(window.Host.Document, MxDocument).SelectedItem = map.Layer(map.LayerCount - 1)
        Return window.Host
    End Function
End Module

''' <summary>
''' Answers the modal dialogs a job opens, in order: a timer on the test's thread hands the topmost
''' open form to the next answer, which returns True once it has dealt with it. What the answered
''' forms and message boxes said is kept in Seen.
''' </summary>
Public Class Dialogs
    Implements IDisposable
    Private m_timer As Timer
    Private ReadOnly m_answers As LinkedList(Of Func(Of Form, Boolean))
    Public ReadOnly Seen As New List(Of String)
    Private m_lastAnswer As DateTime = DateTime.Now

    Public Sub New(ParamArray answers As Func(Of Form, Boolean)())
        m_answers = New LinkedList(Of Func(Of Form, Boolean))(answers)
        StartTimer()
    End Sub

    Private Sub StartTimer()
        m_timer = New Timer With {.Interval = 100}
        AddHandler m_timer.Tick, AddressOf Tick
        m_timer.Start()
    End Sub

    ''' <summary>For a form the job shows without waiting for it: runs the message loop until every answer is used (or a minute has passed).</summary>
    Public Sub WaitForAnswers()
        Dim until As DateTime = DateTime.Now.AddMinutes(1)
        While m_answers.Count > 0 AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public ReadOnly Property Unanswered() As Integer
        Get
            Return m_answers.Count
        End Get
    End Property

    ''' <summary>Hands the topmost open form to the next answer; an answer may itself open dialogs, which later ticks answer.</summary>
    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' A timer does not tick again inside its own handler, so a fresh one answers the dialogs this answer opens.
        DirectCast(sender, Timer).Dispose()
        StartTimer()
        Dim form As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If form Is Nothing Then Return
        If m_answers.Count = 0 OrElse (DateTime.Now - m_lastAnswer).TotalSeconds > 10 Then
            ' A dialog no answer expects would keep the job waiting for ever: close it, and the test fails.
            If form.Modal AndAlso (DateTime.Now - m_lastAnswer).TotalSeconds > 10 Then
                Seen.Add("closed unanswered: " & form.Text & ": " & MessageText(form))
                form.Close()
            End If
            Return
        End If
        Dim answer As Func(Of Form, Boolean) = m_answers.First.Value
        m_answers.RemoveFirst()
        Seen.Add(form.Text & ": " & MessageText(form))
        If answer(form) Then
            m_lastAnswer = DateTime.Now
        Else
            Seen.RemoveAt(Seen.Count - 1)
            m_answers.AddFirst(answer)
        End If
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

    ''' <summary>Types the text into the form's first text or combo box (an input box, a list input), then clicks the button.</summary>
    Public Shared Function Type(ByVal text As String, Optional ByVal caption As String = "OK") As Func(Of Form, Boolean)
        Return Function(form)
                   Dim box As Control = FirstEditable(form)
                   If box Is Nothing Then Return False
                   box.Text = text
                   Return Press(form, caption)
               End Function
    End Function

    Private Shared Function FirstEditable(ByVal container As Control) As Control
        For Each control As Control In container.Controls
            If (TypeOf control Is TextBox AndAlso Not DirectCast(control, TextBox).ReadOnly) OrElse (TypeOf control Is ComboBox AndAlso DirectCast(control, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList) Then Return control
            Dim inner As Control = FirstEditable(control)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Works the form (when it is of the given type), then clicks the button if one is named.</summary>
    Public Shared Function Fill(Of T As Form)(ByVal action As Action(Of T), Optional ByVal caption As String = Nothing) As Func(Of Form, Boolean)
        Return Function(form)
                   If Not TypeOf form Is T Then Return False
                   action(DirectCast(form, T))
                   Return caption Is Nothing OrElse Press(form, caption)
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
