Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

''' <summary>The public helper calls as a caller makes them.</summary>
Public Class HelperTests

    <Fact> Public Sub FunctiesAlgemeen_PromptAndDrawingHelpersGiveTheirResults()
        Dim db As Database = NewDrawing()
        Dim pl As Polyline3d = MxString(db, "MX1", P(0, 0), P(1, 1))
        ' A 2D polyline that the "ALL" selection must leave out, since only the 3D polyline is
        ' expected back.
        Add(db, New Polyline())
        Dim surf As TinSurface = Add(db, New TinSurface With {.Name = "S"})
        ' A BlockReference needs the id of a block definition, so the definition is added to the
        ' block table and committed before the reference is made.
        Dim btr As New BlockTableRecord With {.Name = "Put"}
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            CType(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable).Add(btr)
            tr.Commit()
        End Using
        Dim blk As BlockReference = Add(db, New BlockReference(P(4, 5, 6), btr.Id))

        ' "0" then "4" both go to the integer prompt: expecting 4 means 0 is refused and the
        ' prompt asks again. The final "" answers the second entity pick.
        Answer("1,2,3", "0", "4", "ALL", surf.Id.Handle, pl.Id.Handle, blk.Id.Handle, "")
        Assert.Equal(P(1, 2, 3), ALVAVEX_FunctiesAlgemeen.GetPoint())
        Assert.Equal(4, ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetUserInputInteger("Aantal: "))
        ' "ALL" picks every entity in the drawing, including the 2D polyline, the surface and the
        ' block reference, yet only the 3D polyline's id is expected.
        Assert.Equal({pl.Id}, ALVAVEX_FunctiesAlgemeen.SelectPolylines().Cast(Of ObjectId))
        Assert.Equal(surf.Id, ALVAVEX_FunctiesAlgemeen.ALVAVEX_SelectSurface())
        Assert.Equal(pl.Id, ALVAVEX_FunctiesAlgemeen.Select3DPolyline())
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Assert.Equal(P(4, 5, 6), ALVAVEX_FunctiesAlgemeen.GetBlockInsertionpoint(ed.GetEntity(New PromptEntityOptions("Put: "))))
        ' The empty answer cancels the pick, and the insertion point then falls back to the
        ' origin.
        Assert.Equal(P(0, 0, 0), ALVAVEX_FunctiesAlgemeen.GetBlockInsertionpoint(ed.GetEntity(New PromptEntityOptions("Put: "))))
        ' Expecting 5 means the arguments are read as two x values, then two y values: dx is 3, dy
        ' is 4, and sqrt(9+16) is 5.
        Assert.Equal(5.0, ALVAVEX_FunctiesAlgemeen.GetDistance(0, 3, 0, 4))
        ' The label is read from the polyline's xrecord, so an open transaction from
        ' ALVAVEX_StartTrans surrounds the call.
        Using tr As Transaction = ALVAVEX_Basics.ALVAVEX_StartTrans()
            Assert.Equal("MX1", ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetMxStringLabel(pl.Id))
        End Using

        ALVAVEX_FunctiesAlgemeen.CreateLayer("Nieuw", 3)
        ' A second call with an existing layer name keeps the first colour, ACI 3, rather than
        ' taking 5.
        ALVAVEX_FunctiesAlgemeen.CreateLayer("Nieuw", 5)
        Assert.Equal("ACI 3", db.Layers.Single(Function(l) l.Name = "Nieuw").Color.ToString())
    End Sub

    ''' <summary>
    ''' Duplicate names resolve to the last match in the drawing, and an unknown name gives
    ''' ObjectId.Null.
    ''' </summary>
    <Fact> Public Sub FunctiesAlgemeen_LookupsByNameTakeTheLastMatchOrNull()
        Dim db As Database = NewDrawing()
        Dim surfaces = {"A", "A", "B"}.Select(Function(n) Add(db, New TinSurface With {.Name = n})).ToList()
        Dim alignments = {"As1", "As1"}.Select(Function(n) Add(db, New Alignment With {.Name = n})).ToList()
        Dim profiles As New List(Of ObjectId)
        ' One profile named "P" is made on each of the two alignments named "As1". The profile
        ' lookup then returns the one on the last alignment, profiles(1).
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each a As Alignment In alignments
                profiles.Add(ALVAVEX_FunctiesPline2Alm.ProfileFromPline(a.Id, "P"))
            Next
            tr.Commit()
        End Using
        Assert.Equal(surfaces(1).Id, ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetSurfaceObjectIdByName("A"))
        Assert.Equal(ObjectId.Null, ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetSurfaceObjectIdByName("X"))
        Assert.Equal(alignments(1).Id, ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetAlignmentObjectIdByName("As1"))
        Assert.Equal(ObjectId.Null, ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetAlignmentObjectIdByName("As2"))
        Assert.Equal(profiles(1), ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetProfileObjectIdByName("As1", "P"))
        Assert.Equal(ObjectId.Null, ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetProfileObjectIdByName("As1", "Q"))
        ' No sample line group was ever created, so even the known alignment name gives
        ' ObjectId.Null.
        Assert.Equal(ObjectId.Null, ALVAVEX_FunctiesAlgemeen.ALVAVEX_GetSampleLineGroupObjectIdByName("As1", "SL"))
    End Sub

    <Fact> Public Sub FunctiesSurfaces_MeasureTrianglesAndFindTheEdgesToTrim()
        Dim surf As TinSurface = Square(New TinSurface, 0)
        surf.AddTriangle(P(0, 0, 0), P(3, 0, 0), P(3, 4, 12))
        Dim measured As TinSurfaceTriangle = surf.Triangles.Last()
        ' Of the three edges, only the one between (0,0,0) and (3,4,12) measures sqrt(9+16+144) =
        ' 13, so Edge3 is that edge. The slope of z is counted in the length.
        Assert.Equal(13.0, ALVAVEX_FunctiesSurfaces.ALVAVEX_getTriangleEdge3DLength(measured.Edge3), 10)
        surf.AddTriangle(P(20, 0, 0), P(23, 0, 0), P(20, 4, 0))
        ' The flat right triangle has legs 3 and 4, so its area is 3*4/2 = 6.
        Assert.Equal(6.0, ALVAVEX_FunctiesSurfaces.ALVAVEX_getTriangle3DArea(surf.Triangles.Last()), 10)
        ' Among the square's four triangles, only the bottom one has an obtuse angle, at (5,1):
        ' (-5,-1)·(5,-1) = -24. That angle faces a border edge, so exactly one edge is returned.
        Dim edge As TinSurfaceEdge = ALVAVEX_FunctiesSurfaces.EdgesCollectionToTrim(surf.Triangles.Take(4)).Single()
        Assert.Equal({P(0, 0), P(10, 0)}, {edge.Vertex1.Location, edge.Vertex2.Location})
    End Sub

    <Fact> Public Sub WindowsClasses_GiveUserTimeAndVersion()
        Dim before As Date = Date.Now
        Dim stamp As Date = WindowsClasses.GetCurrentDateAndTime()
        ' The stamp must fall between the two reads of Date.Now taken around the call.
        Assert.InRange(stamp, before, Date.Now)
        Assert.Equal(Environment.UserName, WindowsClasses.GetUserId())
        Assert.Equal("1.0.0", WindowsClasses.VersionNumber())
    End Sub
End Class
