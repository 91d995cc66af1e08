' Builds a Civil 3D alignment and a layout profile from a 3D polyline. AlmFromPline reads the
' polyline's vertices and names the alignment after the label returned by
' ALVAVEX_GetMxStringLabel. It then calls ProfileFromPline to create an empty profile of the same
' name on that alignment, and fills both in one pass over the vertices. Styles, label sets and
' layers come from the drawing's own Civil 3D command settings and object-layer settings.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports AcBr = Autodesk.AutoCAD.BoundaryRepresentation
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcCm = Autodesk.AutoCAD.Colors
Imports RentaRo.ALVAVEX_FunctiesAlgemeen
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class ALVAVEX_FunctiesPline2Alm

    ''' <summary>
    ''' Create Profile based on Polyline vertices and Stationing of Alignment
    ''' </summary>
    ''' <param name="s_AlmObjectID"></param>
    ''' <param name="s_ProfileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ProfileFromPline(ByVal s_AlmObjectID As ObjectId, ByVal s_ProfileName As String) As ObjectId
        ' The profile is created by layout, with no PVIs yet, on the layer from the Profile
        ' object-layer setting and with the style and label set named in the profile layout
        ' command settings.
        Dim s_CivilDoc As CivilDocument = CType(ALVAVEX_CivilDoc, CivilDocument)
        Dim s_ALmLayer As Settings.SettingsObjectLayer = _
            s_CivilDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Settings.SettingsObjectLayerType.Profile)

        Dim s_ProfileSettings As Settings.SettingsCmdCreateProfileLayout = _
            s_CivilDoc.Settings.GetSettings(Of Settings.SettingsCmdCreateProfileLayout)

        Dim s_ProfileOID As ObjectId = Profile.CreateByLayout( _
            s_ProfileName, _
            s_AlmObjectID, _
            s_ALmLayer.LayerId, _
            s_ProfileSettings.StyleSettings.ProfileStyleId.Value, _
            s_ProfileSettings.StyleSettings.ProfileLabelSetId.Value)

        Return s_ProfileOID

    End Function


    ''' <summary>
    ''' Create Alignment and its Profile based on the vertices of a 3D Polyline
    ''' </summary>
    ''' <param name="s_PlineOID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AlmFromPline(ByVal s_PlineOID As ObjectId) As ObjectId
        Dim s_CivilDoc As CivilDocument = CType(ALVAVEX_CivilDoc, CivilDocument)

        ' ALVAVEX_GetMxStringLabel and ProfileFromPline open objects through this transaction.
        Using s_Trans As Transaction = ALVAVEX_StartTrans()
            Dim s_Pline As Polyline3d = s_Trans.GetObject(s_PlineOID, OpenMode.ForRead)
            Dim s_Vertices As New Point3dCollection
            ' Iterating a Polyline3d yields the ObjectIds of its vertices in order; each vertex is
            ' opened here only to read its position.
            For Each s_VertexOID As ObjectId In s_Pline
                Dim s_Vertex As PolylineVertex3d = s_Trans.GetObject(s_VertexOID, OpenMode.ForRead)
                s_Vertices.Add(s_Vertex.Position)
            Next

            Dim s_AlmName As String = ALVAVEX_GetMxStringLabel(s_PlineOID)
            Dim s_ALmLayer As Settings.SettingsObjectLayer = _
                s_CivilDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Settings.SettingsObjectLayerType.Alignment)
            Dim s_AlmSettings As Settings.SettingsCmdCreateAlignmentLayout = _
                s_CivilDoc.Settings.GetSettings(Of Settings.SettingsCmdCreateAlignmentLayout)

            ' Passing ObjectId.Null as the site id creates the alignment without a site.
            Dim s_AlmOID As ObjectId = Alignment.Create(s_CivilDoc, s_AlmName, ObjectId.Null, s_ALmLayer.LayerId, _
                s_AlmSettings.StyleSettings.AlignmentStyleId.Value, s_AlmSettings.StyleSettings.AlignmentLabelSetId.Value)
            ' Both objects are opened for write because line entities and PVIs are added to them
            ' below, and everything is committed together.
            Dim s_Alm As Alignment = s_Trans.GetObject(s_AlmOID, OpenMode.ForWrite)
            Dim s_Profile As Profile = s_Trans.GetObject(ProfileFromPline(s_AlmOID, s_AlmName), OpenMode.ForWrite)

            ' The alignment follows the vertices in plan; each vertex gives a PVI at its plan
            ' distance along the polyline and at its own height.
            Dim s_Station As Double = 0
            ' For example, vertices (0,0,10), (3,4,12) and (3,10,11) give lines (0,0)-(3,4) and
            ' (3,4)-(3,10), and PVIs at station 0 elevation 10, station 5 elevation 12 and station
            ' 11 elevation 11. A single vertex adds no line and only one PVI, at station 0.
            For i As Integer = 0 To s_Vertices.Count - 1
                If i > 0 Then
                    s_Alm.Entities.AddFixedLine(s_Vertices(i - 1), s_Vertices(i))
                    s_Station += GetDistance(s_Vertices(i - 1).X, s_Vertices(i).X, s_Vertices(i - 1).Y, s_Vertices(i).Y)
                End If
                s_Profile.PVIs.AddPVI(s_Station, s_Vertices(i).Z)
            Next

            s_Trans.Commit()
            Return s_AlmOID
        End Using
    End Function

End Class
