' Finds and removes outer triangles of a TIN surface. ALVAVEX_BatchProcessSurfaceTrim passes the
' surface's triangles to EdgesCollectionToTrim, which picks edges that lie opposite an angle over
' 90 degrees and have a triangle on one side only. It then drops each edge that matches a segment
' of one of the surface's breaklines. The resulting array is the kind of edge list that
' ALVAVEX_TrimTriangulation deletes from a surface in its own transaction. The geometry helpers
' measure edges in 3D, get angles from the law of cosines and get area from Heron's formula.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports AcBr = Autodesk.AutoCAD.BoundaryRepresentation
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcCm = Autodesk.AutoCAD.Colors
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Collections.Generic

Public Class ALVAVEX_FunctiesSurfaces

    ''' <summary>
    ''' The edges are removed in one DeleteLines call and committed; after an exception the message
    ''' goes to the command line and the Using ends without Commit, so no deletion is kept.
    ''' </summary>
    Public Shared Function ALVAVEX_TrimTriangulation(EdgesCollection As IEnumerable(Of TinSurfaceEdge), TinSurfaceID As ObjectId)
        Dim dbDoc As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Using tR As Transaction = dbDoc.TransactionManager.StartTransaction
            Try

                ' ObjectId.GetObject opens through tR, the top transaction just started; write
                ' access is needed for DeleteLines.
                Dim tsurf As TinSurface = TryCast(TinSurfaceID.GetObject(OpenMode.ForWrite), TinSurface)
                tsurf.DeleteLines(EdgesCollection)
                tR.Commit()
            Catch eX As System.Exception
                ed.WriteMessage(vbCrLf + eX.ToString)
            End Try
        End Using
    End Function


    Public Shared Function ALVAVEX_BatchProcessSurfaceTrim(oSurfaceID As ObjectId) As IEnumerable(Of TinSurfaceEdge)
        Dim dbDoc As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Using tR As Transaction = dbDoc.TransactionManager.StartTransaction

            Try
                Dim EdgesForTrimming As New List(Of TinSurfaceEdge)
                ' Only the triangles and breaklines are read here, and the transaction is never
                ' committed.
                Dim tsurf As TinSurface = TryCast(oSurfaceID.GetObject(OpenMode.ForWrite), TinSurface)
                ' 90 is passed as the threshold, so only edges opposite an obtuse angle become
                ' candidates.
                Dim FreeEdgesColl As IEnumerable(Of TinSurfaceEdge) = EdgesCollectionToTrim(tsurf.Triangles, 90)

                For Each FreeEdge As TinSurfaceEdge In FreeEdgesColl
                    ' Edges lying on a breakline stay in the surface; only the rest are collected
                    ' for deletion.
                    If Not CheckEdgeAgainstSurfaceBreaklines(FreeEdge) Then
                        EdgesForTrimming.Add(FreeEdge)
                    End If
                Next
                Return EdgesForTrimming.ToArray()

            Catch eX As System.Exception
                ' After an exception the function reaches its end without a Return and yields
                ' Nothing.
                ed.WriteMessage(vbCrLf + eX.ToString)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Determine Triangle Angles with largest Angle and largest Edge length
    ''' Signature 1 setting the minimum angle size 
    ''' </summary>
    ''' <param name="TinSurfaceTriangles"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function EdgesCollectionToTrim(TinSurfaceTriangles As IEnumerable(Of TinSurfaceTriangle), Optional dAngle As Double = 90) As IEnumerable(Of TinSurfaceEdge)
        Dim EdgesList As New List(Of TinSurfaceEdge)()

        Dim Edge1IsOnBorder As Boolean = False
        Dim Edge2IsOnBorder As Boolean = False
        Dim Edge3IsOnBorder As Boolean = False

        ' An edge counts as a border edge when its Triangle1 or Triangle2 is Nothing, that is,
        ' when it has a triangle on one side only.
        For Each triangle As TinSurfaceTriangle In TinSurfaceTriangles
            'check the number of triangles 
            'if there only on triangle found
            If triangle.Edge1.Triangle1 IsNot Nothing And triangle.Edge1.Triangle2 IsNot Nothing Then
            Else
                Edge1IsOnBorder = True
            End If
            'next edge condition
            If triangle.Edge2.Triangle1 IsNot Nothing And triangle.Edge2.Triangle2 IsNot Nothing Then
            Else
                Edge2IsOnBorder = True
            End If
            'next edge condition
            If triangle.Edge3.Triangle1 IsNot Nothing And triangle.Edge3.Triangle2 IsNot Nothing Then
            Else
                Edge3IsOnBorder = True
            End If

            If Edge1IsOnBorder = True Or Edge2IsOnBorder = True Or Edge3IsOnBorder = True Then

                ' The angle test returns at most one edge, the one opposite an angle above dAngle;
                ' with 90 degrees, only an obtuse triangle yields an edge.
                Dim LargestAngleEdge As TinSurfaceEdge = getTriangleAngleByLengthOfEdges(triangle, dAngle)
                If LargestAngleEdge IsNot Nothing Then
                    ' The chosen edge is kept only if it is itself on the border, so a long edge
                    ' shared with an inner triangle is not collected.
                    If LargestAngleEdge.Triangle1 IsNot Nothing And LargestAngleEdge.Triangle2 IsNot Nothing Then
                    Else
                        EdgesList.Add(LargestAngleEdge)
                    End If
                End If
            End If

        Next
        Return EdgesList.ToArray()
    End Function

    ''' <summary>
    ''' Check whether the edge lies on one of the breaklines of its surface
    ''' </summary>
    ''' <param name="edge"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckEdgeAgainstSurfaceBreaklines(edge As TinSurfaceEdge) As Boolean
        Dim result As Boolean = False
        ' Each item k is a group of breaklines in the surface definition, and item i inside it is
        ' one breakline with its own vertex list.
        Dim BreaklinesColl As SurfaceDefinitionBreaklines = edge.Surface.BreaklinesDefinition

        Dim Vertex1OnBreakline As Boolean = False
        Dim Vertex2OnBreakline As Boolean = False
        For k As Integer = 0 To BreaklinesColl.Count() - 1
            For i As Integer = 0 To BreaklinesColl.Item(k).Count() - 1
                Dim breaklineVertices As Point3dCollection = BreaklinesColl.Item(k).Item(i).Vertices
                ' The flags are reset for each breakline, so a match must come from consecutive
                ' vertices of the same breakline.
                Vertex1OnBreakline = False
                Vertex2OnBreakline = False
                For j As Integer = 0 To breaklineVertices.Count() - 1
                    ' Vertex1 at position j followed by Vertex2 at j+1 is a forward match; any
                    ' other next vertex clears both flags.
                    If breaklineVertices.Item(j) = edge.Vertex1.Location Then
                        If breaklineVertices.Count - 1 >= j + 1 Then
                            If edge.Vertex2.Location = breaklineVertices.Item(j + 1) Then
                                Vertex2OnBreakline = True
                                Vertex1OnBreakline = True
                            Else
                                Vertex2OnBreakline = False
                                Vertex1OnBreakline = False
                            End If
                        End If
                    End If
                    If breaklineVertices.Item(j) = edge.Vertex2.Location Then
                        ' This case applies when j has a next vertex, and it accepts Vertex1
                        ' after Vertex2, or before it when j has a previous vertex too.
                        If breaklineVertices.Count - 1 >= j + 1 Then
                            If edge.Vertex1.Location = breaklineVertices.Item(j + 1) OrElse (j > 0 AndAlso edge.Vertex1.Location = breaklineVertices.Item(j - 1)) Then
                                Vertex2OnBreakline = True
                                Vertex1OnBreakline = True
                            Else
                                Vertex2OnBreakline = False
                                Vertex1OnBreakline = False
                            End If
                        End If
                    End If
                    ' The first match jumps to Konec, leaving all three loops at once; result
                    ' stays False when no breakline has the two locations next to each other.
                    If Vertex1OnBreakline = True And Vertex2OnBreakline = True Then
                        result = True
                        GoTo Konec
                    End If
                Next
            Next
        Next
Konec:

        Return result
    End Function

    ''' <summary>
    ''' Each angle comes from the law of cosines on the 3D edge lengths. For example, a=5, b=2, c=4
    ''' gives cos A = (25-4-16)/(-16) = -0.3125, so A is about 108.2 degrees and Edge1 is returned.
    ''' </summary>
    Public Shared Function getTriangleAngleByLengthOfEdges(triangle As TinSurfaceTriangle, Optional Angel As Double = 90) As TinSurfaceEdge
        Dim a_edgeLength As Double = ALVAVEX_getTriangleEdge3DLength(triangle.Edge1)
        Dim b_edgeLength As Double = ALVAVEX_getTriangleEdge3DLength(triangle.Edge2)
        Dim c_edgeLength As Double = ALVAVEX_getTriangleEdge3DLength(triangle.Edge3)

        'Angle A opposite to Edge a
        Dim CosinusAngleA As Double = (a_edgeLength ^ 2 - b_edgeLength ^ 2 - c_edgeLength ^ 2) / (-2 * b_edgeLength * c_edgeLength)
        ' Math.Acos returns radians from 0 to pi, which are converted to degrees next; an argument
        ' outside [-1, 1], as rounding or a zero-length edge can produce, gives NaN, which never
        ' compares greater than Angel.
        Dim AngleA As Double = Math.Acos(CosinusAngleA)
        AngleA = AngleA * 360 / (2 * Math.PI)

        'Angle B opposite to Edge b
        Dim CosinusAngleB As Double = (b_edgeLength ^ 2 - c_edgeLength ^ 2 - a_edgeLength ^ 2) / (-2 * c_edgeLength * a_edgeLength)
        Dim AngleB As Double = Math.Acos(CosinusAngleB)
        AngleB = AngleB * 360 / (2 * Math.PI)

        'Angle C opposite to Edge c
        Dim CosinusAngleC As Double = (c_edgeLength ^ 2 - a_edgeLength ^ 2 - b_edgeLength ^ 2) / (-2 * a_edgeLength * b_edgeLength)
        Dim AngleC As Double = Math.Acos(CosinusAngleC)
        AngleC = AngleC * 360 / (2 * Math.PI)


        ' The angles are tested in the order A, B, C and the first one over Angel wins; for Angel
        ' of 90 or more, at most one angle of a triangle can qualify.
        If AngleA > Angel Then
            Return triangle.Edge1
        ElseIf AngleB > Angel Then
            Return triangle.Edge2
        ElseIf AngleC > Angel Then
            Return triangle.Edge3
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Determine Triangle area
    ''' </summary>
    ''' <param name="triangle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_getTriangle3DArea(triangle As TinSurfaceTriangle) As Double
        Dim a_edgeLength As Double = ALVAVEX_getTriangleEdge3DLength(triangle.Edge1)
        Dim b_edgeLength As Double = ALVAVEX_getTriangleEdge3DLength(triangle.Edge2)
        Dim c_edgeLength As Double = ALVAVEX_getTriangleEdge3DLength(triangle.Edge3)

        ' Heron's formula with semi-perimeter s gives the area of the sloped 3D triangle; for
        ' example, edges 3, 4 and 5 give s = 6 and Sqrt(6*3*2*1) = 6. For a nearly flat triangle,
        ' rounding can make the product negative, and ^ 0.5 then gives NaN.
        Dim s As Double = 0.5 * (a_edgeLength + b_edgeLength + c_edgeLength)

        Return (s * (s - a_edgeLength) * (s - b_edgeLength) * (s - c_edgeLength)) ^ 0.5
    End Function

    ''' <summary>
    ''' Determine 3D length of a triangle edge
    ''' </summary>
    ''' <param name="edge"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_getTriangleEdge3DLength(edge As TinSurfaceEdge) As Double
        Dim point_v1 As Point3d = edge.Vertex1.Location
        Dim point_v2 As Point3d = edge.Vertex2.Location
        ' This is the full 3D distance including Z, unlike GetDistance; for example, (0,0,0) to
        ' (2,3,6) gives Sqrt(4+9+36) = 7.
        Return (((point_v1.X - point_v2.X) ^ 2 + (point_v1.Y - point_v2.Y) ^ 2 + (point_v1.Z - point_v2.Z) ^ 2) ^ 0.5)
    End Function
End Class
