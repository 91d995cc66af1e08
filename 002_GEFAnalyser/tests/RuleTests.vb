Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

''' <summary>The rules and error paths that the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Points the shared GEFFolder at a fresh folder and returns only the file name.
    ''' ImportGEFBestand resolves that name inside GEFFolder.
    ''' </summary>
    Private Shared Function GefFile(content As String) As String
        GEFFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(GEFFolder)
        File.WriteAllText(Path.Combine(GEFFolder, "T.gef"), content)
        Return "T.gef"
    End Function

    ''' <summary>Rows 2 to 4 lie in the scan window: a void friction, exponent forms and negative depths.</summary>
    Private Const Venster As String = "#COLUMN= 3" & vbLf & "#COLUMNVOID= 3, -9999" & vbLf & "#FIRSTSCAN= 2" & vbLf & "#LASTSCAN= 4" & vbLf & "#EOH=" & vbLf &
        "0.1 1 0.01" & vbLf & vbLf & "-1.0 2.5e+001 -9999" & vbLf & "-1.5 5 1.0e-001" & vbLf & "-2.5 4 0.04" & vbLf & "3 4 0.04" & vbLf

    <Fact> Public Sub GEFWaarde_ScalesTheMantissaByItsExponent()
        ' The mantissa is multiplied by ten to the signed exponent: 1.234 * 10^2 = 123.4 and 1.234
        ' * 10^-2 = 0.01234. An exponent of "000" leaves the mantissa unchanged.
        Assert.Equal(123.4, ImportGEF.GEFWaarde("1.234", "+", "002"), 10)
        Assert.Equal(0.01234, ImportGEF.GEFWaarde("1.234", "-", "002"), 10)
        Assert.Equal(1.234, ImportGEF.GEFWaarde("1.234", "-", "000"))
    End Sub

    <Fact> Public Sub ImportGEFBestand_ReadsTheScanWindowWithVoidsExponentsAndNegativeDepths()
        NewDrawing()
        ' GEF numbers have a decimal point also where the regional settings use a comma.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.GetCultureInfo("nl-NL")
        Dim gef As String = GefFile("#XYID= 31000, 100.5, 200.25" & vbLf & "#ZID= 31000, 1.5" & vbLf & Venster)
        ' False asks for every row in the scan window, not just the definition rows.
        Assert.True(ImportGEF.ImportGEFBestand(gef, False))
        ' The blank line is not counted as a scan, so rows 2 to 4 are -1.0, -1.5 and -2.5. These
        ' are stored as positive depths.
        Assert.Equal({1.0, 1.5, 2.5}, GEFWaarden.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(H_SondeerLengte))))
        ' 2.5e+001 reads as 25.
        Assert.Equal({25.0, 5.0, 4.0}, GEFWaarden.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(H_PuntDruk))))
        ' H_FS is the third column divided by the second: 0.1 / 5 = 0.02 and 0.04 / 4 = 0.01. The
        ' void value -9999 becomes 0.
        Assert.Equal({0.0, 0.02, 0.01}, GEFWaarden.Rows.Cast(Of DataRow).Select(Function(r) Math.Round(CDbl(r(H_FS)), 10)))
        ' These values are parsed with a decimal point even under the nl-NL culture set above.
        Assert.Equal({100.5, 200.25, 1.5}, {XCoord, YCoord, ZCoord})
        ' The column count comes from the #COLUMN line.
        Assert.Equal(3, Aantalkolommen)
        Assert.Equal(1.0, Laagdikte)
        ' The file is closed again, so it can be written.
        File.AppendAllText(Path.Combine(GEFFolder, gef), vbLf)
        ' A file without #COLUMNVOID does not keep the void value of the file before it.
        ImportGEF.ImportGEFBestand(GefFile(Venster.Replace("3, -9999", "3, 0.04")), False)
        ' With no #COLUMNVOID line, 0.04 is ordinary data again.
        Assert.True(ImportGEF.ImportGEFBestand(GefFile(Venster.Replace("#COLUMNVOID= 3, -9999" & vbLf, "")), False))
        ' Row 2 keeps 0.04 / 4 = 0.01 instead of being voided by the value of the file before.
        Assert.Equal(0.01, CDbl(GEFWaarden.Rows(2)(H_FS)), 10)
    End Sub

    <Fact> Public Sub ImportGEFBestand_DefinitionOnlyStopsAfterTwoDataLines()
        NewDrawing()
        ' The scan window allows nine rows, but definition-only mode still stops after two.
        Assert.True(ImportGEF.ImportGEFBestand(GefFile(Venster.Replace("#LASTSCAN= 4", "#LASTSCAN= 9").Replace("#FIRSTSCAN= 2", "#FIRSTSCAN= 1")), True))
        ' Depths 0.1 and 1.0: the second value is the -1.0 of the window text made positive.
        Assert.Equal({0.1, 1.0}, GEFWaarden.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(H_SondeerLengte))))
        ' Fewer than three rows: the layer thickness falls back to 1.
        Assert.Equal(1.0, Laagdikte)
    End Sub

    <Fact> Public Sub ImportGEFBestand_RefusesDataBeforeTheColumnDefinition()
        NewDrawing()
        Dim result As Boolean = True
        ' Data with no #COLUMN header fails: a single message box is shown and False is returned.
        Dim texts As List(Of String) = WithDialogs(Sub() result = ImportGEF.ImportGEFBestand(GefFile("#EOH=" & vbLf & "1 2 3" & vbLf), False))
        Assert.False(result)
        Assert.Equal({"Dit is geen geldig GEF bestand. De toepassing wordt afgesloten!"}, texts)
    End Sub

    <Fact> Public Sub FillSWTable_LabelsByTheFirstBoundaryWithStrictFsBounds()
        NewDrawing()
        ' The config file shipped in ContentDir yields 18 analysis rows.
        Assert.True(MateriaalToekenning.FillAnalyseTabel())
        Assert.Equal(18, AnalyseTabel.Rows.Count)
        ' The import is only there to give GEFWaarden its columns. Its rows are cleared straight
        ' after.
        ImportGEF.ImportGEFBestand(GefFile(Venster), False)
        GEFWaarden.Rows.Clear()
        ' Fs exactly on a point, above both sand lines, above the loose sand line only, Fs 0, and the sixth line.
        Dim puntdruk() As Double = {20, 20, 2, 20, 5}, fs() As Double = {0.01, 0.005, 0.005, 0, 0.025}
        For i As Integer = 0 To fs.Length - 1
            ' Each row gets depth 1, the qc value, 0, and the Fs value. Only qc and Fs vary
            ' between cases.
            GEFWaarden.Rows.Add(1, puntdruk(i), 0, fs(i))
        Next
        Assert.True(MateriaalToekenning.FillSWTable())
        ' A point lying exactly on a line gets no label, because the bounds are strict. Fs 0 gets
        ' no label either.
        Assert.Equal({"", "Zand", "Zand-Los", "", "Leem-Stijf"}, GEFWaarden.Rows.Cast(Of DataRow).Select(Function(r) r(H_Grondsoort).ToString()))
    End Sub

    <Fact> Public Sub FillAnalyseTabel_SkipsBlankLinesAndShowsWhyAnUnreadableConfigFails()
        NewDrawing()
        Dim empty As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' The backslashes in CONFIG_LOCATION are turned into slashes so the folder path also works
        ' where "/" is the separator.
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(empty, CONFIG_LOCATION.Replace("\", "/"))))
        SetContentDir(empty & Path.DirectorySeparatorChar)
        ' The real config is copied with two blank lines appended.
        File.WriteAllText(ConfigFile, File.ReadAllText(Path.Combine(ContentDir, CONFIG_LOCATION)) & vbLf & vbLf)
        Dim result As Boolean
        ' The blank lines are skipped: no message, and still 18 rows.
        Assert.Empty(WithDialogs(Sub() result = MateriaalToekenning.FillAnalyseTabel()))
        Assert.True(result)
        Assert.Equal(18, AnalyseTabel.Rows.Count)
        File.Delete(ConfigFile)
        ' With the file deleted, loading fails with one message naming GEFAnalyser.Config.
        Dim texts As List(Of String) = WithDialogs(Sub() result = MateriaalToekenning.FillAnalyseTabel())
        Assert.False(result)
        Assert.Contains("GEFAnalyser.Config", texts.Single())
    End Sub

    <Fact> Public Sub CreateC3DPoints_KeepsOnlyLayersThatHoldForTheControlDepth()
        NewDrawing()
        ImportGEF.ImportGEFBestand(GefFile(Venster), False)
        GEFWaarden.Rows.Clear()
        ' The material label column is not made by the import, so it is added here.
        GEFWaarden.Columns.Add(H_Grondsoort)
        ' Two Veen rows are fewer than the window of Ceiling(1.0 / 0.5) = 2 rows that must follow;
        ' at the end of the table, the rows that are left are enough.
        Dim labels() As String = {"Zand", "Zand", "Zand", "Veen", "Veen", "Zand", "Zand", "Zand", "Klei-Slap", "Klei-Slap", "Klei-Slap", "Klei-Slap", "Veen", "Veen"}
        For i As Integer = 0 To labels.Length - 1
            ' Depth is 0.5 * (i + 1). Klei-Slap starts at i = 8 (depth 4.5) and the last Veen at i
            ' = 12 (depth 6.5). With ZCoord 1 this gives the elevations -3.5 and -5.5 checked
            ' below.
            GEFWaarden.Rows.Add(0.5 * (i + 1), 1, 0.1, 0.1, labels(i))
        Next
        Controlediepte = 1.0
        Laagdikte = 0.5
        ZCoord = 1
        Assert.Empty(WithDialogs(Sub() C3D_Functions.CreateC3DPoints(False)))
        Assert.Equal({"Klei-Slap", "Veen"}, Entities(Of CogoPoint).Select(Function(p) p.RawDescription))
        Assert.Equal({-3.5, -5.5}, Entities(Of CogoPoint).Select(Function(p) p.Elevation))
    End Sub

    <Fact> Public Sub ProfileView_RefusesAPointBelowItOrAViewThatIsNotThereAndReleasesTheDrawing()
        NewDrawing()
        LP = "As/PV"
        Dim point As CogoPoint
        Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
            ' The point is at elevation -10.5, just below the view's lowest elevation of -10.
            point = CivilDoc.CogoPoints.Add(New Point3dCollection({New Point3d(100, 0, -10.5)}), "Veen", True)(0).GetObject(OpenMode.ForRead)
            tr.Commit()
        End Using
        Dim texts As List(Of String) = WithDialogs(Sub() C3D_Functions.ProjectC3DPointsOnProfileView(point))
        Assert.StartsWith("Het lengteprofiel heeft een bereik", texts.Single())
        ' The drawing is unlocked again after the refusal.
        Assert.Equal(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked, AcadDoc.LockMode())
        ' A view name that is not in the drawing, e.g. after a rename, is not taken for another view.
        LP = "As/PX"
        ' Elevation 0 is inside the view's range, so only the unknown view name can be refused.
        point.Elevation = 0
        Assert.Single(WithDialogs(Sub() C3D_Functions.ProjectC3DPointsOnProfileView(point)))
        ImportGEF.ImportGEFBestand(GefFile(Sondering), False)
        ' Drawing graphs for a view that is not in the drawing throws.
        Assert.Throws(Of NullReferenceException)(Sub() C3D_Functions.TekenGrafieken("T.gef"))
        ' The document lock is released even though the call threw.
        Assert.Equal(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked, AcadDoc.LockMode())
        ' Nothing is left behind from the failed drawing: no points, texts or block references.
        Assert.Empty(Entities(Of DBPoint))
        Assert.Empty(Entities(Of DBText))
        Assert.Empty(Entities(Of BlockReference))
    End Sub
End Class
