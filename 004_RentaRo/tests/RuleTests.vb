Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

''' <summary>The rules and error paths the commands rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Builds a fresh surface holding only this triangle, so Single() returns it.
    ''' </summary>
    Private Shared Function Triangle(a As Point3d, b As Point3d, c As Point3d) As TinSurfaceTriangle
        Dim surf As New TinSurface
        surf.AddTriangle(a, b, c)
        Return surf.Triangles.Single()
    End Function

    ''' <summary>
    ''' The default limit is exclusive: the 3-4-5 right triangle's angle of exactly 90 degrees gives
    ''' Nothing. The obtuse triangle's angle is acos(-24/26), about 157.4 degrees, so it passes the
    ''' default but not a limit of 170. A triangle with two coincident points also gives Nothing.
    ''' </summary>
    <Fact> Public Sub ObtuseAngle_IsStrictlyOverTheLimitAndFacesItsEdge()
        Dim obtuse As TinSurfaceTriangle = Triangle(P(5, 1), P(0, 0), P(10, 0))
        Assert.Null(ALVAVEX_FunctiesSurfaces.getTriangleAngleByLengthOfEdges(Triangle(P(0, 0), P(4, 0), P(0, 3))))
        Dim edge As TinSurfaceEdge = ALVAVEX_FunctiesSurfaces.getTriangleAngleByLengthOfEdges(obtuse)
        Assert.Equal({P(0, 0), P(10, 0)}, {edge.Vertex1.Location, edge.Vertex2.Location})
        Assert.Null(ALVAVEX_FunctiesSurfaces.getTriangleAngleByLengthOfEdges(obtuse, 170))
        Assert.Null(ALVAVEX_FunctiesSurfaces.getTriangleAngleByLengthOfEdges(Triangle(P(0, 0), P(0, 0), P(5, 1))))
    End Sub

    <Fact> Public Sub EdgesCollectionToTrim_TakesBorderEdgesOnly()
        Dim surf As TinSurface = Square(New TinSurface, 0)
        ' The added triangle shares the edge (0,0)-(10,0), so that edge is no longer on the
        ' border. Its own angle at (5,-1) is obtuse too.
        surf.AddTriangle(P(0, 0), P(5, -1), P(10, 0))
        ' The obtuse angles of both bottom triangles now face the shared inner edge.
        Assert.Empty(ALVAVEX_FunctiesSurfaces.EdgesCollectionToTrim(surf.Triangles))
    End Sub

    ''' <summary>
    ''' Replaces all of the surface's breaklines with the given point lists, then asks whether they
    ''' hold the edge.
    ''' </summary>
    Private Shared Function Holds(edge As TinSurfaceEdge, ParamArray lines As Point3d()()) As Boolean
        edge.Surface.BreaklinesDefinition.Clear()
        Dim op As New SurfaceOperationAddBreakline
        op.AddRange(lines.Select(Function(l) New SurfaceBreakline(New Point3dCollection(l))))
        edge.Surface.BreaklinesDefinition.Add(op)
        Return ALVAVEX_FunctiesSurfaces.CheckEdgeAgainstSurfaceBreaklines(edge)
    End Function

    ''' <summary>
    ''' The edge runs from (0,0) to (10,0). It counts as held only when both endpoints lie on one
    ''' breakline, in either direction. Endpoints split over two breaklines, or a line through one
    ''' endpoint, do not count.
    ''' </summary>
    <Fact> Public Sub Breaklines_HoldAnEdgeOnOneBreaklineInEitherOrder()
        Dim edge As TinSurfaceEdge = Square(New TinSurface, 0).Triangles.First().Edge1
        Assert.True(Holds(edge, {P(-5, 0), P(0, 0), P(10, 0)}))
        Assert.True(Holds(edge, {P(20, 0), P(10, 0), P(0, 0)}))
        Assert.True(Holds(edge, {P(10, 0), P(0, 0)}))
        Assert.False(Holds(edge, {P(-5, 0), P(0, 0)}, {P(10, 0), P(20, 0)}))
        Assert.False(Holds(edge, {P(0, 0), P(5, 1)}))
    End Sub

    <Fact> Public Sub Commands_EndQuietlyOnACancelledPickOrAnEmptySelection()
        Dim db As Database = NewDrawing()
        MxString(db, "WEG1", P(0, 0), P(1, 1))
        ' Each empty answer cancels one command's first prompt, so neither writes its message nor
        ' creates an alignment.
        Answer("", "")
        Call New Master().ALVAVEX_IdMxString()
        Call New Master().ALVAVEX_Pta()
        Assert.DoesNotContain("Mx Stringnaam", CommandLine)
        Assert.DoesNotContain("Create Alignment", CommandLine)
        Assert.Empty(Objects(Of Alignment))
    End Sub

    <Fact> Public Sub IdMxString_TellsWhenThePolylineHasNoXrecord()
        Dim db As Database = NewDrawing()
        Dim plain As Polyline3d = MxString(db, Nothing, P(0, 0), P(1, 1))
        Dim other As Polyline3d = MxString(db, Nothing, P(0, 0), P(1, 1))
        other.CreateExtensionDictionary()
        ' One has no extension dictionary, the other a dictionary without MXGENIO1.
        Answer(plain.Id.Handle, other.Id.Handle)
        Call New Master().ALVAVEX_IdMxString()
        Call New Master().ALVAVEX_IdMxString()
        ' Splitting on the message gives one more piece than its count, so subtracting 1 counts
        ' the two warnings, one per polyline.
        Assert.Equal(2, CommandLine.Split({"De 3d polyline is niet via de genio importer ingelezen!"}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact> Public Sub RebuildAllSurfaces_SaysSoWhenThereAreNone()
        NewDrawing()
        ' With no surfaces, the command shows only this message box, and its text is captured
        ' while the dialog is closed.
        Assert.Equal({"Er zijn geen surfaces aanwezig in je dwg!"}, WithDialogs(Sub() Call New Master().ALVAVEX_RebuildAllSurfaces()))
    End Sub
End Class
