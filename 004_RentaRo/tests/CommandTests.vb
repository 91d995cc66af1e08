Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

''' <summary>One test a job, started from the command as a user would.</summary>
Public Class CommandTests

    <Fact> Public Sub TrimSurface_TakesBorderEdgesFacingAnObtuseAngleUntilNoneIsLeft()
        Dim db As Database = NewDrawing()
        ' This polyline's handle is the first answer, so the surface prompt first gets a
        ' non-surface object.
        Dim pl As Polyline3d = MxString(db, Nothing, P(0, 0), P(1, 1))
        Dim surf As TinSurface = Add(db, Square(Square(New TinSurface With {.Name = "Grond"}, 0), 100))
        surf.BreaklinesDefinition.Add(New SurfaceOperationAddBreakline From {New SurfaceBreakline(New Point3dCollection({P(110, 0), P(100, 0)}))})
        ' The answers, in order: the polyline (rejected), the surface "Grond", and an empty answer
        ' that accepts the default of 10 iterations.
        Answer(pl.Id.Handle, "Grond", "")
        Call New Master().ALVAVEX_TrimSurface()
        Assert.Contains("Geselecteerd object is geen TINSurface!", CommandLine)
        Assert.Contains("Max number of itarations:  <10>", CommandLine)
        Dim left As List(Of String) = surf.Triangles.Select(Function(t) t.ToString()).ToList()
        ' Seven triangles are left. The outer triangle at the origin is removed.
        Assert.Equal(7, left.Count)
        Assert.DoesNotContain("[(0,0,0) (10,0,0) (5,1,0)]", left)
        ' The triangle that touches the breakline is kept.
        Assert.Contains("[(100,0,0) (110,0,0) (105,1,0)]", left)
        ' "Nothing left to trim." appears nine times in the command line.
        Assert.Equal(9, CommandLine.Split({"Nothing left to trim."}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain("There are still invalid triangles", CommandLine)
    End Sub

    <Fact> Public Sub Pta_MakesAnAlignmentAndProfileForEachSelectedPolyline()
        Dim db As Database = NewDrawing()
        MxString(db, "WEG1", P(0, 0, 1), P(3, 4, 2), P(3, 10, 5))
        MxString(db, "WEG2", P(0, 0, 0), P(0, 2, 7))
        ' A plain 2D polyline gets no alignment; only the two 3D polylines do.
        Add(db, New Polyline())
        Answer("ALL")
        Call New Master().ALVAVEX_Pta()
        Dim alignments As List(Of Alignment) = Objects(Of Alignment)()
        Assert.Equal({"WEG1", "WEG2"}, alignments.Select(Function(a) a.Name))
        Dim station, offset As Double
        ' The point (3,7) lies on the second segment: 5 along (0,0)-(3,4), plus 3 up the line x =
        ' 3, which gives station 8.
        alignments(0).StationOffset(3, 7, station, offset)
        Assert.Equal(8.0, station)
        Dim profile As Profile = Objects(Of Profile).First()
        Assert.Equal("WEG1", profile.Name)
        Assert.Equal(alignments(0).Id, profile.AlignmentId)
        ' PVI stations are the running horizontal lengths: 0, then 5, then 5 + 6 = 11. The
        ' elevations are the vertices' Z values.
        Assert.Equal({0.0, 5.0, 11.0}, profile.PVIs.Select(Function(v) v.Station))
        Assert.Equal({1.0, 2.0, 5.0}, profile.PVIs.Select(Function(v) v.Elevation))
        Assert.Contains("Create Alignment and Profile: done", CommandLine)
    End Sub

    <Fact> Public Sub RebuildAllSurfaces_RebuildsEverySurface()
        Dim db As Database = NewDrawing()
        Add(db, Square(New TinSurface With {.Name = "A"}, 0))
        Add(db, New TinVolumeSurface With {.Name = "B"})
        Call New Master().ALVAVEX_RebuildAllSurfaces()
        ' Both surfaces are rebuilt exactly once, the volume surface included.
        Assert.Equal({1, 1}, Objects(Of Surface).Select(Function(s) s.RebuildCount))
    End Sub

    <Fact> Public Sub IdMxString_ShowsTheOriginalMxStringName()
        Dim db As Database = NewDrawing()
        Answer(MxString(db, "MX-WEG1", P(0, 0), P(1, 1)).Id.Handle)
        Call New Master().ALVAVEX_IdMxString()
        Assert.EndsWith("Originele Mx Stringnaam: MX-WEG1", CommandLine)
    End Sub

    <Fact> Public Sub ExportPipesTo3DPoly_ExportsEachPipeOfTheCheckedNetworks()
        Dim db As Database = NewDrawing()
        For Each name As String In {"Riool", "Water"}
            Dim network As New Network With {.Name = name}
            db.Add(network, Nothing)
            ' The start Z is the name's length, which is 5 for both "Riool" and "Water".
            network.AddPipe(Add(db, New Pipe With {.StartPoint = P(0, 0, name.Length), .EndPoint = P(5, 0, 1)}).Id)
            network.AddPipe(Add(db, New Pipe With {.StartPoint = P(5, 0, 1), .EndPoint = P(5, 5, 2)}).Id)
        Next
        Dim listed As String() = Nothing
        WithDialogs(Sub() Call New Master().Dalvivo_ExportPipesTo3DPoly(),
                    Sub(f)
                        Dim frm As ExportPipeNetworks = CType(f, ExportPipeNetworks)
                        listed = frm.CheckedListBox1.Items.Cast(Of String).ToArray()
                        ' Only the second listed network, "Water", is checked.
                        frm.CheckedListBox1.SetItemChecked(1, True)
                    End Sub)
        Assert.Equal({"Riool", "Water"}, listed)
        Dim polylines As List(Of Polyline3d) = Objects(Of Polyline3d)()
        ' The two polylines come from Water's two pipes only.
        Assert.Equal(2, polylines.Count)
        Assert.Equal({P(0, 0, 5), P(5, 0, 1)}, polylines(0).Children.OfType(Of PolylineVertex3d).Select(Function(v) v.Position))
        Assert.Equal({P(5, 0, 1), P(5, 5, 2)}, polylines(1).Children.OfType(Of PolylineVertex3d).Select(Function(v) v.Position))
        ' Every exported polyline is owned by model space.
        Assert.All(polylines, Sub(pl) Assert.Same(db.ModelSpace, pl.Owner))
    End Sub
End Class
