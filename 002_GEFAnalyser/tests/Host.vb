Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Microsoft.Win32

' The plug-in keeps its state in shared fields, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the host does for the tests: a new drawing with the content folder registered, the answers
''' to the editor's prompts, and a user who closes the dialogs that come up.
''' </summary>
Module Host
    Public ReadOnly ContentDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Content") & Path.DirectorySeparatorChar

    Public Sub SetContentDir(folder As String)
        Registry.LocalMachine.CreateSubKey(HostApplicationServices.Current.UserRegistryProductRootKey).SetValue("AECCContent_Dir", folder)
    End Sub

    ''' <summary>A drawing with layer "0" and "Grond", and alignment "As" from (0,0) to (1000,0)
    ''' with profile view "PV" at (0,500), start station 0, lowest elevation -10, exaggeration 2.</summary>
    Public Function NewDrawing(ParamArray answers() As String) As Document
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        SetContentDir(ContentDir)
        XCoord = 0 : YCoord = 0 : ZCoord = 0
        Dim doc As Document = Core.Application.DocumentManager.Add("")
        Dim q As New Queue(Of String)(answers)
        doc.Editor.Input = Function(m) If(q.Count > 0, q.Dequeue(), Nothing)
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            CType(tr.GetObject(db.LayerTableId, OpenMode.ForWrite), LayerTable).Add(New LayerTableRecord With {.Name = "Grond"})
            Dim alignment As New Alignment With {.Name = "As"}
            alignment.Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(1000, 0, 0))
            db.ModelSpace.AppendEntity(alignment)
            Dim style As New ProfileViewStyle
            style.GraphStyle.VerticalExaggeration = 2
            db.Add(style, Nothing)
            alignment.AddProfileView(db.ModelSpace.AppendEntity(New ProfileView With {.Name = "PV", .Location = New Point3d(0, 500, 0), .StationStart = 0, .ElevationMin = -10, .StyleId = style.Id}))
            tr.Commit()
        End Using
        GetCivilObjects.Civil3DObtained()
        Return doc
    End Function

    Public Function Entities(Of T)() As List(Of T)
        Return Core.Application.DocumentManager.MdiActiveDocument.Database.Objects.OfType(Of T).ToList()
    End Function

    Public Function PointGroupNamed(name As String) As PointGroup
        Return Entities(Of PointGroup).Single(Function(g) g.Name = name)
    End Function

    ''' <summary>
    ''' Runs action while a user answers each modal form it shows: handle may fill the form in;
    ''' then its accept button is clicked, or it is closed. Returns the message boxes' texts.
    ''' </summary>
    Public Function WithDialogs(action As Action, Optional handle As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                       ' Mono's message box keeps its text in the field msgbox_text.
                                       Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       If field IsNot Nothing Then texts.Add(CStr(field.GetValue(f)))
                                       If handle IsNot Nothing AndAlso field Is Nothing Then handle(f)
                                       If Not f.Visible Then Continue For
                                       If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>The import form as the GEFAnalyser command opens it.</summary>
    Public Function OpenImportForm() As FRM_GEFAnalyser
        Call New Global.GEFAnalyser.GEFAnalyser().GefAnalyser()
        Return System.Windows.Forms.Application.OpenForms.OfType(Of FRM_GEFAnalyser).Last()
    End Function

    ''' <summary>Browses to a new folder holding the given GEF files and checks them all.</summary>
    Public Function BrowseAndCheck(frm As FRM_GEFAnalyser, ParamArray files() As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        For i As Integer = 0 To files.Length - 1 Step 2
            File.WriteAllText(Path.Combine(folder, files(i)), files(i + 1))
        Next
        frm.FolderBrowserDialog1.SelectedPath = folder
        WithDialogs(Sub() frm.BTN_Browse.PerformClick())
        frm.BTN_SelectAll.PerformClick()
        Return folder
    End Function

    Public Const GefKop As String = "#GEFID= 1, 1, 0" & vbLf & "#COLUMN= 3" & vbLf & "#COLUMNVOID= 3, -9999" & vbLf &
        "#FIRSTSCAN= 1" & vbLf & "#LASTSCAN= 11" & vbLf

    ''' <summary>A sounding at (100,200), ground level 1: an unlabelled first row, Zand from 1.0,
    ''' Klei-Zandig from 2.5 and Veen from 4.0 m depth.</summary>
    Public Const GefData As String = "#EOH=" & vbLf &
        "0.5 0 0" & vbLf & "1.0 10 0.08" & vbLf & "1.5 10 0.08" & vbLf & "2.0 10 0.08" & vbLf &
        "2.5 1 0.035" & vbLf & "3.0 1 0.035" & vbLf & "3.5 1 0.035" & vbLf &
        "4.0 0.2 0.02" & vbLf & "4.5 0.2 0.02" & vbLf & "5.0 0.2 0.02" & vbLf & "5.5 0.2 0.02" & vbLf

    Public Const Sondering As String = GefKop & "#XYID= 31000, 100, 200" & vbLf & "#ZID= 31000, 1" & vbLf & GefData
End Module
