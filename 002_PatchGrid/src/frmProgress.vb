Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Progress window whose owner is either a Form or a raw window handle.
''' </summary>
Friend Class frmProgress
    Inherits System.Windows.Forms.Form

    Public WriteOnly Property Max() As Integer
        Set(ByVal Value As Integer)
            progBar.Maximum = Value
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Value = progBar.Value
        End Get
        Set(ByVal Value As Integer)
            ' The value must lie within the bar's Minimum to Maximum, so set Max first. Refresh
            ' repaints at once, even while the caller keeps the UI thread busy.
            progBar.Value = Value
            Me.Refresh()
        End Set
    End Property

    Public Property Style() As System.Windows.Forms.ProgressBarStyle
        Get
            Style = progBar.Style
        End Get
        Set(ByVal Value As System.Windows.Forms.ProgressBarStyle)
            progBar.Style = Value
        End Set
    End Property

    Private Sub lblProgress_Change()
        Me.Refresh()
    End Sub
   
    Private Sub frmProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.CenterToParent()
            ' Runs on the first show and makes the bar continuous, unless Marquee was set before.
            If Me.Style <> ProgressBarStyle.Marquee Then Me.progBar.Style = ProgressBarStyle.Continuous

        Catch ex As Exception
            MsgBox("broke")
        End Try

    End Sub
    Sub New(ByVal ParentForm As Form)
        ' This call is required by the Windows Form Designer.
        Call InitializeComponent()

        ' Designate the form passed to this constructor as the owner of the progress form.
        Me.Owner = ParentForm
        ' -1 means there is no handle, so Show uses the Owner given here.
        parentProgram = New IntPtr(-1)
    End Sub
    Sub New(ByVal parentHWND As IntPtr)
        ' This call is required by the Windows Form Designer.
        Call InitializeComponent()
        parentProgram = parentHWND
    End Sub
    Dim parentProgram As IntPtr
    ''' <summary>
    ''' Overloads only hides the base Show. A call through a Form reference skips the owner
    ''' handling.
    ''' </summary>
    Public Overloads Sub Show()
        If Me.Style = ProgressBarStyle.Marquee Then
            Me.progBar.MarqueeAnimationSpeed = 50
        End If
        If parentProgram = New IntPtr(-1) Then
            MyBase.Show()
        Else
            ' Wraps the handle so a non-.NET window can own this form.
            MyBase.Show(New Win32HWNDWrapper(parentProgram))
        End If
    End Sub
End Class
''' <summary>
''' Lets a raw window handle be passed wherever an IWin32Window owner is expected.
''' </summary>
Public Class Win32HWNDWrapper : Implements IWin32Window
    Private _hwnd As IntPtr
    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub
End Class
