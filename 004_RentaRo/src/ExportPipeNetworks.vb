Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Public Class ExportPipeNetworks

    ''' <summary>
    ''' Each pipe of the checked networks becomes a 3D polyline from its start point to its end
    ''' point in model space.
    ''' </summary>
    Private Sub BTN_Export_Click(sender As Object, e As EventArgs) Handles BTN_Export.Click
        ' One transaction covers every network. If anything throws before Commit, none of the
        ' polylines are kept.
        Using Tm As Transaction = ALVAVEX_StartTrans()
            Dim Bt As BlockTable = Tm.GetObject(ALVAVEX_WorkingDB.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tm.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            For Each PipeNetworkId As ObjectId In ALVAVEX_CivilDoc.GetPipeNetworkIds
                Dim PipeNetwork As Network = DirectCast(Tm.GetObject(PipeNetworkId, OpenMode.ForRead), Network)
                ' Networks are matched to the check list by name, because the list holds names.
                If Not CheckedListBox1.CheckedItems.Contains(PipeNetwork.Name) Then Continue For

                For Each PipeId As ObjectId In PipeNetwork.GetPipeIds
                    Dim PipeObj As Pipe = DirectCast(Tm.GetObject(PipeId, OpenMode.ForRead), Pipe)
                    ' Two vertices and not closed: a straight 3D line from start to end point,
                    ' keeping each point's elevation.
                    Dim Pl3D As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({PipeObj.StartPoint, PipeObj.EndPoint}), False)
                    Ms.AppendEntity(Pl3D)
                    ' The new polyline is registered with the transaction so that it is committed
                    ' along with it.
                    Tm.AddNewlyCreatedDBObject(Pl3D, True)
                Next
            Next

            Tm.Commit()
        End Using

        ' Setting DialogResult closes the modal form and reports OK to ShowModalDialog.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
