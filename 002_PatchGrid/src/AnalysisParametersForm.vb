Option Strict Off
Option Explicit On

''' <summary>
''' Parameter dialog. OK and Cancel close it, so the caller reads the text boxes after it is
''' closed.
''' </summary>
Public Class AnalysisParametersForm
	
	''' <summary>
	''' Snapshot of the text boxes taken in Load. Cancel puts these values back.
	''' </summary>
	Dim m_MPI As String
	Dim m_buffer As String
	Dim m_boundary As String
	Dim m_cwed As String
	
	Private m_blnCanUnload As Boolean
	Property CanUnload() As Boolean
		Get
			CanUnload = m_blnCanUnload
		End Get
		Set(ByVal value As boolean)
			m_blnCanUnload = Value
		End Set
	End Property
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) handles cmdCancel.Click
		
		txtMPI.Text = m_MPI
		txtBufferDistance.Text = m_buffer
		txtBoundaryInfl.Text = m_boundary
		txtCWEDFilename.Text = m_cwed
		'Cancel Button:
		CanUnload = True
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) handles cmdOK.Click
		CanUnload = True
		Me.Close()
	End Sub
	
	''' <summary>
	''' Closing is refused while CanUnload is False. Set it to True before a real close.
	''' </summary>
	Private Sub AnalysisParametersForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		If CanUnload Then
			e.Cancel = False
		Else
			e.Cancel = True
		End If
	End Sub
	
	Private Sub frmAnalParams_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) handles MyBase.Load
		
		m_MPI = txtMPI.Text
		m_buffer = txtBufferDistance.Text
		m_boundary = txtBoundaryInfl.Text
		m_cwed = txtCWEDFilename.Text
		
		' Each Load resets this flag, so closing stays blocked until it is set again.
		CanUnload = False
	End Sub
	
	
	Private Sub txtCWEDFilename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) handles txtCWEDFilename.Click
		Dim ofd As OpenFileDialog
		
		ofd = New OpenFileDialog
		ofd.Filter = "CSV File|*.csv" 'Limit filter
		
		' If the file dialog is cancelled, the previous file name is kept.
		If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			txtCWEDFilename.Text = ofd.FileName
		End If
	End Sub
End Class
