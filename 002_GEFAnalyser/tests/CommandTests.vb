Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

''' <summary>One test a job, started from the command as a user would.</summary>
Public Class CommandTests

    ''' <summary>
    ''' The command builds the form and sets the shared default fields; the test checks both right
    ''' after opening. The import button starts disabled because no file is checked yet.
    ''' </summary>
    <Fact> Public Sub GEFAnalyser_OpensTheImportFormWithLayersProfileViewsAndDefaults()
        NewDrawing()
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            Assert.Equal("Import GEF Data", frm.Text)
            ' Each of the four layer lists holds exactly the layers of the drawing: "0" plus the
            ' "Grond" layer that NewDrawing adds.
            For Each cbo As ComboBox In {frm.CBO_Puntdruk_Laag, frm.CBO_LokaleWrijving_Laag, frm.CBO_Wrijvingsgetal_Laag, frm.CBO_Text_Layer}
                Assert.Equal({"0", "Grond"}, cbo.Items.Cast(Of String))
            Next
            ' One item per profile view, written as the alignment name, a slash, then the view
            ' name. One alignment with one view gives the single item "As/PV".
            Assert.Equal({"As/PV"}, frm.CBO_As_Lengteprofiel.Items.Cast(Of String))
            Assert.False(frm.BTN_Importeer.Enabled)
            ' These are shared fields, not controls, so later tests see whatever an earlier import
            ' left in them.
            Assert.Equal(0.1, Controlediepte)
            Assert.Equal({5.0, 1.0, 100.0, 1.0}, {LfScale, QcScale, FsScale, teksthoogte})
            Assert.Equal({"0", "0", "0", "0"}, {QCLayer, LFLayer, FSLayer, TextLayer})
        End Using
    End Sub

    ''' <summary>
    ''' BrowseAndCheck takes name and content pairs. "c.txt" gets empty content and must not be
    ''' listed.
    ''' </summary>
    <Fact> Public Sub Browse_ListsGefFilesByNameAndTheButtonsCheckThem()
        NewDrawing()
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            BrowseAndCheck(frm, "a.gef", Sondering, "B.GEF", Sondering, "c.txt", "")
            ' Only .gef files are listed, with the extension matched regardless of case, so
            ' "B.GEF" counts. The names are sorted because listing order is not fixed.
            Assert.Equal({"a.gef", "B.GEF"}, frm.ListView_GEF.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))
            Assert.True(frm.BTN_Importeer.Enabled)
            ' The import button follows whether any item is checked. Deselect all clears every
            ' check, so the button turns off.
            frm.BTN_DeselectAll.PerformClick()
            Assert.False(frm.BTN_Importeer.Enabled)
            ' Setting Checked directly, without a button, re-enables import, so the enabled state
            ' reacts to item checks themselves.
            frm.ListView_GEF.Items(1).Checked = True
            Assert.True(frm.BTN_Importeer.Enabled)
            ' WisLijst empties the list. This is what the next tests rely on to avoid re-importing
            ' earlier files.
            frm.BTN_WisLijst.PerformClick()
            Assert.Equal(0, frm.ListView_GEF.Items.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Sondering lies at (100,200) with ground level 1. Its scans give Zand from 1.0 m, Klei-Zandig
    ''' from 2.5 m and Veen from 4.0 m depth.
    ''' </summary>
    <Fact> Public Sub Importeer_MakesTheSoilGroupsAndPointsAtConfirmedBoundaries()
        NewDrawing()
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            BrowseAndCheck(frm, "S01.gef", Sondering)
            frm.CHK_Civil3DPoints.Checked = True
            ' A successful import shows no message box at all.
            Assert.Empty(WithDialogs(Sub() frm.BTN_Importeer.PerformClick()))
            ' With the list cleared, the files of the earlier import are not imported again.
            frm.BTN_WisLijst.PerformClick()
            ' The refusal message and the empty list show that the second click adds nothing. So
            ' the points below come from the first import only.
            Assert.Equal({"U heeft geen GEF bestanden geselecteerd voor de import"}, WithDialogs(Sub() frm.BTN_Importeer.PerformClick()))
        End Using
        ' All six groups are created, in this order, even for materials with no point here.
        Assert.Equal({"Zand", "Zand-Los", "Klei-Slap", "Klei-Zandig", "Veen", "Leem-Stijf"}, Entities(Of PointGroup).Select(Function(g) g.Name))
        Dim points As List(Of CogoPoint) = Entities(Of CogoPoint)()
        Assert.Equal({"Zand", "Klei-Zandig", "Veen"}, points.Select(Function(p) p.RawDescription))
        ' Elevation is ground level minus boundary depth: 1 - 1.0 = 0, 1 - 2.5 = -1.5, 1 - 4.0 =
        ' -3.
        Assert.Equal({0.0, -1.5, -3.0}, points.Select(Function(p) p.Elevation))
        ' Every point takes the file's #XYID position.
        Assert.All(points, Sub(p) Assert.Equal({100.0, 200.0}, {p.Easting, p.Northing}))
        ' A point joins the group named after its own description.
        Assert.Equal("Veen", PointGroupNamed("Veen").Points.Single().RawDescription)
        ' The Zand-Los group exists from the group list above but gets no point.
        Assert.Empty(PointGroupNamed("Zand-Los").Points)
    End Sub

    <Fact> Public Sub ImporteerLocatie_MakesTheMaaiveldGroupAndOneGroundLevelPointAFile()
        NewDrawing()
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            ' The second file differs only in ground level: 3 instead of 1.
            BrowseAndCheck(frm, "S01.gef", Sondering, "S02.gef", Sondering.Replace("#ZID= 31000, 1", "#ZID= 31000, 3"))
            frm.CHK_Civil3DPoints.Checked = True
            frm.CHK_LocationOnly.Checked = True
            Assert.Empty(WithDialogs(Sub() frm.BTN_Importeer.PerformClick()))
        End Using
        Dim points As List(Of CogoPoint) = Entities(Of CogoPoint)()
        ' Location-only mode writes one point per file, described as "Maaiveld " followed by the
        ' file name without its extension.
        Assert.Equal({"Maaiveld S01", "Maaiveld S02"}, points.Select(Function(p) p.RawDescription))
        ' Each point lies 0.5 below its file's #ZID level: 1 - 0.5 = 0.5 and 3 - 0.5 = 2.5.
        Assert.Equal({0.5, 2.5}, points.Select(Function(p) p.Elevation))
        ' Both location points land in the single Maaiveld group.
        Assert.Equal(2, PointGroupNamed("Maaiveld").Points.Count)
    End Sub

    <Fact> Public Sub Puntprojectie_DrawsEachPointInTheProfileView()
        NewDrawing()
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            BrowseAndCheck(frm, "S01.gef", Sondering)
            frm.CHK_Civil3DPoints.Checked = True
            ' Drawing in the profile view needs a view chosen in CBO_As_Lengteprofiel. Without one
            ' the import is refused before anything is made.
            frm.Chk_TekenInLengteProfiel.Checked = True
            frm.CHK_Puntprojectie.Checked = True
            ' Without a profile view nothing is imported.
            Assert.Equal({"U moet een as en lengteprofiel selecteren in combinatie met de gekozen opties."}, WithDialogs(Sub() frm.BTN_Importeer.PerformClick()))
            ' The refusal happens before any Civil 3D point is created.
            Assert.Empty(Entities(Of CogoPoint))
            frm.CBO_As_Lengteprofiel.SelectedItem = "As/PV"
            Assert.Empty(WithDialogs(Sub() frm.BTN_Importeer.PerformClick()))
        End Using
        ' Station 100; y = 500 + (elevation + 10) * 2.
        Assert.Equal({New Point3d(100, 520, 0), New Point3d(100, 517, 0), New Point3d(100, 514, 0)}, Entities(Of DBPoint).Select(Function(p) p.Position))
        ' Only texts directly in model space are kept, so labels inside the graph blocks of other
        ' runs are left out.
        Dim texts As List(Of DBText) = Entities(Of DBText).Where(Function(t) t.Owner Is Core.Application.DocumentManager.MdiActiveDocument.Database.ModelSpace).ToList()
        ' Each projected point gets two labels, its description then its elevation. The elevation
        ' is written without trailing zeros, so -3.0 shows as "-3".
        Assert.Equal({"Zand", "0", "Klei-Zandig", "-1.5", "Veen", "-3"}, texts.Select(Function(t) t.TextString))
        ' The elevation label sits 0.2 right of and 0.8 above its point at (100,520).
        Assert.Equal(New Point3d(100.2, 520.8, 0), texts(1).Position)
    End Sub

    ''' <summary>
    ''' Runs once without and once with the grid, to check that grid lines appear only when asked
    ''' for.
    ''' </summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub Boorprofielen_DrawTheCurvesScalesAndLegendsAsABlock(grid As Boolean)
        NewDrawing()
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            BrowseAndCheck(frm, "S01.gef", Sondering)
            frm.CHK_Civil3DPoints.Checked = True
            frm.Chk_TekenInLengteProfiel.Checked = True
            frm.CHK_GRID.Checked = grid
            frm.CBO_As_Lengteprofiel.SelectedItem = "As/PV"
            frm.CBO_Puntdruk_Laag.SelectedItem = "Grond"
            ' A qc scale of 2 makes each qc unit two drawing units wide. This gives the x of 120
            ' for qc 10 below.
            frm.TXT_Pundruk_HSchaal.Text = "2"
            frm.TXT_Wrijvingsgetal_HSchaal.Text = "200"
            ' Text height 3 applies to the legend texts checked further down.
            frm.TXT_Teksthoogte.Text = "3"
            Assert.Empty(WithDialogs(Sub() frm.BTN_Importeer.PerformClick()))
        End Using
        ' All graphs of a file go into one block named after the file, and that block is inserted
        ' exactly once.
        Dim block As BlockTableRecord = Entities(Of BlockTableRecord).Single(Function(b) b.Name = "S01.gef")
        Assert.Equal(block.Id, Entities(Of BlockReference).Single().BlockTableRecord)
        Dim lines As List(Of Polyline) = block.Children.OfType(Of Polyline).ToList()
        Dim texts As List(Of DBText) = block.Children.OfType(Of DBText).ToList()
        ' The curves start at the ground level in the view, (100, 500 + 11 * 2); depth counts twice.
        Dim qc As Polyline = lines.Single(Function(l) l.Layer = "Grond")
        ' The qc curve is drawn red on the chosen "Grond" layer.
        Assert.Equal("RGB 255,0,0", qc.Color.ToString())
        ' Ground level 1 maps to y = 500 + 11 * 2 = 522. The row "0.5 0 0" gives (100 + 0 * 2, 522
        ' - 0.5 * 2) = (100,521). The row "1.0 10" gives (100 + 10 * 2, 520) = (120,520).
        Assert.Equal({New Point2d(100, 522), New Point2d(100, 521), New Point2d(120, 520)}, Enumerable.Range(0, 3).Select(Function(i) qc.GetPoint2dAt(i)))
        ' qc scale: ticks every 4 * QcScale up to 24, offset to the right at 108, 116, 124, labelled
        ' with the qc value up to 12; the LF and FS scales label their first tick 4 too.
        Assert.Equal({"0", "4", "8", "12"}, texts.Where(Function(t) t.Position.Y = 523.5).Select(Function(t) t.TextString))
        ' The LF scale labels sit 4 above the qc labels, at 527.5.
        Assert.Equal({"0", "4"}, texts.Where(Function(t) t.Position.Y = 527.5).Select(Function(t) t.TextString))
        ' The FS scale labels sit another 4 higher, at 531.5.
        Assert.Equal({"0", "4"}, texts.Where(Function(t) t.Position.Y = 531.5).Select(Function(t) t.TextString))
        ' Tick marks are two-vertex polylines 0.75 above ground level, at x = 100 + 8k: 108, 116,
        ' 124.
        Assert.Equal({108.0, 116.0, 124.0}, lines.Where(Function(l) l.NumberOfVertices = 2 AndAlso l.GetPoint2dAt(0).Y = 522.75 AndAlso l.GetPoint2dAt(0).X > 100).Select(Function(l) l.GetPoint2dAt(0).X))
        Assert.Equal(3.0, texts.Single(Function(t) t.TextString = "Conusweerstand (MPA)").Height)
        ' The file name title sits 20 left of the station and 13 above ground level.
        Assert.Contains(texts, Function(t) t.TextString = "S01.gef" AndAlso t.Position = New Point3d(80, 535, 0))
        ' Grid lines are told apart from other polylines only by their grey colour.
        Dim gridLines As List(Of Polyline) = lines.Where(Function(l) l.Color.ToString() = "RGB 102,102,102").ToList()
        If grid Then
            ' Vertical lines every 4 to the right, horizontal ones every 4 down to the depth span of 10.
            Assert.Equal({100.0, 104.0, 108.0, 112.0}, gridLines.Where(Function(l) l.GetPoint2dAt(0).Y = 522 AndAlso l.GetPoint2dAt(1).Y = 512).Select(Function(l) l.GetPoint2dAt(0).X))
            ' The horizontal grid lines all end at x 124, the right end of the qc scale.
            Assert.Equal({522.0, 518.0, 514.0}, gridLines.Where(Function(l) l.GetPoint2dAt(1).X = 124).Select(Function(l) l.GetPoint2dAt(0).Y))
        Else
            ' Without the grid option, no grey polyline is drawn at all.
            Assert.Empty(gridLines)
        End If
    End Sub

    <Fact> Public Sub EditConfigFile_OpensTheConfigFileInNotepad()
        NewDrawing()
        ' A shell script named notepad.exe is put first on PATH. It writes its first argument to
        ' arg.txt, which shows what the button launched.
        Dim bin As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(bin)
        File.WriteAllText(Path.Combine(bin, "notepad.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & bin & "/arg.txt""" & vbLf)
        ' The script must be executable for Process.Start to run it.
        Process.Start("chmod", "+x " & bin & "/notepad.exe").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            frm.BTN_EditConfigfile.PerformClick()
        End Using
        Dim arg As String = Path.Combine(bin, "arg.txt")
        Dim waited As Integer = 0
        ' The launched process runs on its own, so the test polls for its output every 50 ms for
        ' up to 10 s.
        While Not File.Exists(arg) AndAlso waited < 10000
            Threading.Thread.Sleep(50)
            waited += 50
        End While
        ' The editor was given the path of the config file itself.
        Assert.Equal(ConfigFile, File.ReadAllText(arg))
        ' The config file exists at that path, and its first character is "!".
        Assert.StartsWith("!", File.ReadAllText(ConfigFile))
    End Sub

    <Fact> Public Sub GEFTEST_MakesTheTestgroepAndASecondRunShowsTheRefusal()
        NewDrawing()
        Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
            ' Two points are made: PT1 and XPT.
            CivilDoc.CogoPoints.Add(New Point3dCollection({New Point3d(1, 2, 3)}), "PT1", True)
            CivilDoc.CogoPoints.Add(New Point3dCollection({New Point3d(1, 2, 3)}), "XPT", True)
            tr.Commit()
        End Using
        ' The first run shows no message box.
        Assert.Empty(WithDialogs(Sub() Call New Global.GEFAnalyser.GEFAnalyser().Geftest()))
        ' Of the two points, only PT1 ends up in the new Testgroep.
        Assert.Equal("PT1", PointGroupNamed("Testgroep").Points.Single().RawDescription)
        Dim texts As List(Of String) = WithDialogs(Sub() Call New Global.GEFAnalyser.GEFAnalyser().Geftest())
        ' The second run shows exactly one message, and that message names the existing group.
        Assert.Contains("Testgroep", texts.Single())
        ' No second group is created by the refused run.
        Assert.Single(Entities(Of PointGroup))
    End Sub

    <Fact> Public Sub GefWithoutCoordinates_AsksForThemAndTakesAPickedPoint()
        ' "7,8,9" is queued as the answer to the editor's point prompt. The pick button in the
        ' coordinate form consumes it.
        NewDrawing("7,8,9")
        Using frm As FRM_GEFAnalyser = OpenImportForm()
            frm.CHK_Civil3DPoints.Checked = True
            ' The coordinates of a file imported before are not taken over.
            BrowseAndCheck(frm, "S00.gef", Sondering)
            ' S00 sets XCoord, YCoord and ZCoord from its #XYID and #ZID lines. This is the state
            ' that must not leak into S01.
            WithDialogs(Sub() frm.BTN_Importeer.PerformClick())
            frm.BTN_WisLijst.PerformClick()
            ' S01 has no #XYID or #ZID line, so the import asks for coordinates.
            BrowseAndCheck(frm, "S01.gef", GefKop & GefData)
            Dim shown As String = Nothing
            WithDialogs(Sub() frm.BTN_Importeer.PerformClick(),
                        Sub(f)
                            Dim coord As FRM_Coordinaat = CType(f, FRM_Coordinaat)
                            ' The three fields are read before picking, to see what the form was
                            ' pre-filled with.
                            shown = coord.TXT_X.Text & coord.TXT_Y.Text & coord.TXT_Z.Text
                            coord.BTN_PickCoordinate.PerformClick()
                            ' Button1 confirms the picked coordinates and closes the form.
                            coord.Button1.PerformClick()
                        End Sub)
            Assert.Equal("", shown)
            ' The import form is enabled again after the coordinate form closes.
            Assert.True(frm.Enabled, "the import form takes clicks again once the coordinates are given")
        End Using
        Assert.Equal({7.0, 8.0, 9.0}, {XCoord, YCoord, ZCoord})
        ' S00's three points come first, so index 3 is S01's first point, Zand. Its elevation is Z
        ' 9 minus depth 1.0, which gives 8.
        Dim zand As CogoPoint = Entities(Of CogoPoint)(3)
        Assert.Equal(New Point3d(7, 8, 8), New Point3d(zand.Easting, zand.Northing, zand.Elevation))
    End Sub
End Class
