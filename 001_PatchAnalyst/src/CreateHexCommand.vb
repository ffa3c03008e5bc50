Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


''' <summary>
''' The Create Hex Command creates a new shapefile of hexagon regions
''' covering the selected layer.
''' </summary>
<ComClass(CreateHexCommand.ClassId, CreateHexCommand.InterfaceId, CreateHexCommand.EventsId)>
<ProgId("PatchAnalyst.CreateHexCommand")>
Public NotInheritable Class CreateHexCommand
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' These constants must equal the Guid attribute on the class. Changing any of them registers
    ''' the command as a new COM class.
    ''' </summary>
    Public Const ClassId As String = "bd2354c8-7c32-449d-ac06-9110d61b038f"
    Public Const InterfaceId As String = "4b089f73-82b2-42ec-8f27-b5aa52500871"
    Public Const EventsId As String = "ed71f11b-b5ca-474f-ab29-f0d594925062"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces print literal braces, so the key becomes
        ' HKEY_CLASSES_ROOT\CLSID\{bd2354c8-7c32-449d-ac06-9110d61b038f}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

Public Sub New()
    MyBase.New()

    MyBase.m_category = "" 'localizable text
    MyBase.m_caption = "Create Hexagon Regions" 'localizable text 
    MyBase.m_message = "" 'localizable text 
    MyBase.m_toolTip = "" 'localizable text 
    MyBase.m_name = "patchAnalyst_CreateHexRegions" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")
End Sub

Private m_application As ESRI.ArcGIS.Framework.IApplication

''' <summary>
''' The focus map is read again on every access, so this always follows the map the user is viewing.
''' </summary>
Public ReadOnly Property Map() As IMap
    Get
        Dim pDoc As IMxDocument = m_application.Document
        Return pDoc.FocusMap
    End Get
End Property

#Region "Overridden Class Methods"

'''<summary>
'''Occurs when this command is created
'''</summary>
'''<param name="hook">An object that references the application and extended by the command.
'''</param>
Public Overrides Sub OnCreate(ByVal hook As Object)
    If hook Is Nothing Then
        Return
    End If

    ' The hook is stored before the type test, so a hook that is not ArcMap is kept but leaves
    ' m_enabled False.
    m_application = hook
    If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
        m_enabled = True
    Else
        m_enabled = False
    End If
End Sub

'''<summary>
'''Occurs when this command is triggered.
'''</summary>
Public Overrides Sub OnClick()
    Call CommonProcesses.CheckAndSetMapUnits(m_application)
    Dim pDoc As IBasicDocument = m_application.Document
    Dim pInputLayer As IFeatureLayer = pDoc.SelectedLayer
    If pInputLayer Is Nothing Then
        MsgBox("One layer, and only one, needs to be selected (highlighted).", MsgBoxStyle.Exclamation, "Cannot create Hexagons")
        Return
    End If

    ' Any failure while reading the dataset is ignored, so the existence check applies only to
    ' layers that resolve to a shapefile path.
    Try
        Dim shapeFileDS As IDataset = pInputLayer
        If Not File.Exists(Path.Combine(shapeFileDS.Workspace.PathName, shapeFileDS.BrowseName & ".shp")) Then
            MsgBox("Input file " & Path.Combine(shapeFileDS.Workspace.PathName, shapeFileDS.BrowseName & ".shp") & " does not exist. Cannot continue")
            Return
        End If
    Catch ex As Exception
        'Might not be a shapefile or might have a weird name (contains full stops (.))
    End Try

    Dim dataset As IDataset = pInputLayer.FeatureClass
    Dim workspace As IWorkspace = dataset.Workspace

    Dim strArea As String
    strArea = InputBox("Area of hexagons in hectares?", "Making Hexagons from " & pInputLayer.Name & "...", "100")
    ' Only the numeric form is checked. The text goes to the generator exactly as typed.
    If Not IsNumeric(strArea) Then
        MsgBox("Numbers are the only valid input", , "Bad data type")
        Return
    End If

    Dim strOffset As String
    strOffset = InputBox("Offset for making hexagon?  In range 0.0 - 1.0", "Assigning Offset...", 0.5)
    If Not IsNumeric(strOffset) Then
        MsgBox("Numbers are the only valid input", , "Bad data type")
        Return
    End If

    Dim fd As SaveFileDialog = New SaveFileDialog
    fd.Filter = "Shapefile (*.shp)|*.shp"
    If fd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return

    'If the file trying to save as exists, delete it.
    If File.Exists(fd.FileName) Then
        ' A file that cannot be deleted is left in place and generation still goes ahead.
        Try
            File.Delete(fd.FileName)
        Catch ex As Exception
        End Try
    End If
    ' The input is the layer's shapefile, whatever the layer is called in the table of contents.
    ' The output goes to the chosen file's folder.
    Dim strHexOutput As String = CreateHex(Path.Combine(workspace.PathName, dataset.Name & ".shp"), fd.FileName, strArea, strOffset)
    ' An empty result means failure, and the user has already been told why.
    If strHexOutput = "" Then Exit Sub

    Dim pFeatureLayer As IFeatureLayer
    Dim pFeatureClass As IFeatureClass

    Dim strFolderName As String
    Dim strFileName As String
    ' Splits at the last backslash, so "C:\data\hex.shp" gives workspace "C:\data" and class
    ' "hex.shp".
    strFolderName = Left(strHexOutput, InStrRev(strHexOutput, IO.Path.DirectorySeparatorChar) - 1)
    strFileName = Mid(strHexOutput, InStrRev(strHexOutput, IO.Path.DirectorySeparatorChar) + 1)

    Dim pWorkspaceFact As IWorkspaceFactory = New ShapefileWorkspaceFactory


    Dim pFeatureWorkspace As IFeatureWorkspace
    pFeatureWorkspace = pWorkspaceFact.OpenFromFile(strFolderName, 0)
    pFeatureLayer = New FeatureLayer
    pFeatureClass = pFeatureWorkspace.OpenFeatureClass(strFileName)

    pFeatureLayer.FeatureClass = pFeatureClass
    pFeatureLayer.Name = pFeatureClass.AliasName()
    pFeatureLayer.Visible = True
    Map.AddLayer(pFeatureLayer)

End Sub

Public Overrides ReadOnly Property Enabled() As Boolean
    Get
        Return CommonProcesses.IsLayerSelected(m_application)
    End Get
End Property

Public Function CreateHex(ByRef strShapeInFilename As String, ByRef strArea As String, ByRef strOffset As String) As String

    Dim strDirectory As String
    ' The path must contain a directory separator. Otherwise InStrRev returns 0 and Left is given -1, which
    ' throws.
    strDirectory = Left(strShapeInFilename, InStrRev(strShapeInFilename, IO.Path.DirectorySeparatorChar) - 1)
    Dim hexOutFilename As String
    Try
        hexOutFilename = Path.Combine(strDirectory, "hex.shp")
    Catch ex As Exception
        Return ""
    End Try

    Return CreateHex(strShapeInFilename, hexOutFilename, strArea, strOffset)

End Function

''' <summary>
''' Executes the hexagon creation process
''' </summary>
''' <param name="strShapeInFilename">The input coverage</param>
''' <param name="strArea">The hexagon area</param>
''' <param name="strOffset">The offset of the cell center.</param>
Public Function CreateHex(ByRef strShapeInFilename As String, strShapeOutFilename As String, ByRef strArea As String, ByRef strOffset As String) As String

    Dim strProcessPath As String

    ' hex.exe has to sit in the same directory as this assembly.
    strProcessPath = Path.Combine(My.Application.Info.DirectoryPath, "hex.exe")

    If Not File.Exists(strProcessPath) Then
        MsgBox(strProcessPath & " could not be found.  Cannot create hexes.", , "Missing Component")
        Return ""
    End If

    Dim strShapeOutFinalFilename As String
    ' Every ".S" is replaced, or every ".s" if there is no uppercase match, including any in
    ' directory names. For example, C:\d\roads.shp is passed as "C:\d\roads_Zhp".
    If InStr(strShapeInFilename, ".S") > 0 Then
        strShapeOutFinalFilename = """" & Replace(strShapeInFilename, ".S", "_Z") & """"
    Else
        strShapeOutFinalFilename = """" & Replace(strShapeInFilename, ".s", "_Z") & """"
    End If

    Dim strDirectory As String
    strDirectory = Left(strShapeInFilename, InStrRev(strShapeInFilename, IO.Path.DirectorySeparatorChar) - 1)
    Dim fileOut As String
    Try
        fileOut = CommonProcesses.MakeFileName(Path.GetDirectoryName(strShapeOutFilename), Path.GetFileNameWithoutExtension(strShapeOutFilename), "shp")
    Catch ex As Exception
        ' Exit Function returns Nothing, which compares equal to "" in the caller's check.
        Exit Function
    End Try

    ' The extension is removed and the path is quoted so it survives spaces. "C:\d\hex.shp"
    ' becomes "C:\d\hex" in quotes.
    Dim strFileOutFinal As String = """" & Replace(fileOut, ".shp", "") & """"
    Try
        ' strDirectory now holds the quoted error-log path, not a directory.
        strDirectory = """" & CommonProcesses.MakeFileName(strDirectory, "error", "log") & """"
    Catch ex As Exception
        Exit Function
    End Try

    Dim strArguments As String
    ' Five arguments go to hex.exe in this order: input, output base, log, area, offset.
    strArguments = strShapeOutFinalFilename & " " & strFileOutFinal & " " & strDirectory
    strArguments = strArguments & " " & strArea & " " & strOffset

    Dim newProcess As New Process()
    Dim startInfo As New ProcessStartInfo(strProcessPath, strArguments)
    newProcess.StartInfo = startInfo
    newProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
    newProcess.StartInfo.ErrorDialog = False
    newProcess.Start()
    ' This blocks the ArcMap UI thread until the generator exits.
    newProcess.WaitForExit()
    newProcess.Dispose()

    'Open error file
    strDirectory = Replace(strDirectory, """", "")
    FileOpen(1, strDirectory, OpenMode.Input, OpenAccess.Read)
    Dim strError As String
    ' Only the first character of the log is read as the status code.
    strError = InputString(1, 1)
    FileClose(1)

    ' The one-character string is converted to a number for each Case. A character that is not a
    ' digit makes the comparison throw.
    Select Case strError
        Case 0
            MsgBox("Cannot open input .SHP file", , )

        Case 1
            MsgBox("Hexagon area larger than coverage bounding box - try a smaler area", , )

        Case 2
            MsgBox("Cannot open output .SHP file", , )

        Case 3
            MsgBox("Cannot open output .DBF file", , )

        Case 4
            MsgBox("Cannot open output .SHX file", , )

        Case 5
            MsgBox("System limitation of 10,000,000 hexagons exceeded - try larger area", , )

        Case 6
            MsgBox("Could not allocate sufficient memory to complete this process", , )

        ' Code 7 is the only success. Any other value falls through, deletes the log and returns
        ' "".
        Case 7
            File.Delete(strDirectory)
            Return fileOut
    End Select

    File.Delete(strDirectory)
    Return ""

End Function
#End Region
End Class
