Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports System.Windows.Forms

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Public Class Master
    <CommandMethod("ALVAVEX_TrimSurface")>
    Public Sub ALVAVEX_TrimSurface()

        'Autocad object initialisation
        Dim Ed As Editor = ALVAVEX_Basics.ALVAVEX_Editor()

        'Write a message to the command line
        Ed.WriteMessage("Trim Triangulation " & WindowsClasses.VersionNumber() & " © Northwind Engineering")

        'Select surface
        Dim Surf As ObjectId = ALVAVEX_SelectSurface()

        'Select number of iterations
        Dim Iterations As Integer = ALVAVEX_GetUserInputInteger("Max number of itarations: ", 10)

        Try
            ' With zero or fewer iterations the loop never runs and no message is written.
            For i = 0 To Iterations - 1

                'Get the edges of the triangulation which are to be flipped
                Dim colTinSurfaceEdge As IEnumerable(Of TinSurfaceEdge) = ALVAVEX_BatchProcessSurfaceTrim(Surf)

                If colTinSurfaceEdge.Count > 0 Then ALVAVEX_TrimTriangulation(colTinSurfaceEdge, Surf) Else Ed.WriteMessage(vbNewLine & "Nothing left to trim. There are no more triangles on the edge of the surface which have no inner angle greater then 90gr and the opposite edge not being part of the boundary or a surface breakline.")

                ' This warns only when the final pass still found edges, so more iterations may be
                ' needed.
                If i = Iterations - 1 And colTinSurfaceEdge.Count > 0 Then Ed.WriteMessage(vbNewLine & "There are still invalid triangles left after " & Iterations & " number of itirations")

            Next

        Catch ex As System.Exception
            Ed.WriteMessage(vbNewLine & ex.ToString)
        End Try

    End Sub

    <CommandMethod("ALVAVEX_Pta")>
    Public Sub ALVAVEX_Pta()

        'Autocad object initialisation
        Dim Ed As Editor = ALVAVEX_Basics.ALVAVEX_Editor()

        Ed.WriteMessage("3DPolyline2Alignment " & WindowsClasses.VersionNumber() & " © Northwind Engineering")

        Dim PlineIds As ObjectIdCollection = SelectPolylines()
        ' The command ends when no polylines were selected.
        If IsNothing(PlineIds) Then Exit Sub

        Dim LastIndex As Integer = PlineIds.Count - 1

        Dim pm As New ProgressMeter

        'start the progress meter
        pm.Start("Create Alignment and Profile")

        'set the limit
        'make sure this value does not equal 0
        pm.SetLimit(LastIndex)

        'Loop Through All the Polylines Creating Alignments and Profiles
        For i As Integer = 0 To LastIndex

            AlmFromPline(PlineIds.Item(i))

            'move the progress meter
            pm.MeterProgress()
            ' Refreshing the status bar redraws the meter while the loop keeps AutoCAD busy.
            Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Update()


        Next

        'Stops the progress meter
        pm.Stop()

    End Sub

    <CommandMethod("ALVAVEX_RebuildAllSurfaces")>
    Public Sub ALVAVEX_RebuildAllSurfaces()

        'Autocad object initialisation
        Dim Ed As Editor = ALVAVEX_Basics.ALVAVEX_Editor()

        'Write a message to the command line
        Ed.WriteMessage("RebuildAllSurfaces " & WindowsClasses.VersionNumber() & " © Northwind Engineering")

        'Create civil document object
        Dim CivDoc As CivilDocument = ALVAVEX_Basics.ALVAVEX_CivilDoc

        Dim SurfaceIds As ObjectIdCollection = CivDoc.GetSurfaceIds

        If SurfaceIds.Count = 0 Then
            ' The drawing has no surfaces, so the user is told and nothing is rebuilt.
            MessageBox.Show("Er zijn geen surfaces aanwezig in je dwg!", "Oeps!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Create transaction
        Using Tm As Transaction = ALVAVEX_Basics.ALVAVEX_StartTrans()

            ' All surfaces are rebuilt in one transaction and committed together once the loop
            ' ends.
            For Each SurfaceId As ObjectId In SurfaceIds

                ' Rebuild needs the surface opened for write.
                Dim Surf As Autodesk.Civil.DatabaseServices.Surface = SurfaceId.GetObject(OpenMode.ForWrite)
                Surf.Rebuild()

            Next

            Tm.Commit()
            Tm.Dispose()
        End Using

    End Sub

    <CommandMethod("ALVAVEX_IdMxString")>
    Public Sub ALVAVEX_IdMxString()

        'Autocad object initialisation
        Dim Ed As Editor = ALVAVEX_Basics.ALVAVEX_Editor()

        'Write a message to the command line
        Ed.WriteMessage("IdMxString " & WindowsClasses.VersionNumber() & " © Northwind Engineering")

        'Get user to select 3D polyline
        Dim Id3DPl As ObjectId = Select3DPolyline()
        ' An empty ObjectId means the selection was cancelled.
        If Id3DPl = Nothing Then Exit Sub


        'Create transaction
        Using Tm As Transaction = ALVAVEX_Basics.ALVAVEX_StartTrans()

            'define selected 3D polyline
            Dim Pl3D As Polyline3d = Id3DPl.GetObject(OpenMode.ForRead)

            Try
                'define the xrecord data object and the dictionary which contains the xrecord object
                Dim Dict As DBDictionary = Tm.GetObject(Pl3D.ExtensionDictionary, OpenMode.ForRead, False)
                ' If the extension dictionary has no MXGENIO1 entry, GetAt throws an AutoCAD
                ' exception, and the catch reports the polyline as not imported.
                Dim Xr As Xrecord = Tm.GetObject(Dict.GetAt("MXGENIO1"), OpenMode.ForRead, False)

                'Split data in array of strings so it is easy to process
                Dim sString() As String = Split(Xr.Data.ToString, ")")

                'Modify the string so you can show the originally chosen mx string
                Dim str As String = sString(3).Substring(3)

                'Show message to user containing the originally chosen mx string name
                Ed.WriteMessage("Originele Mx Stringnaam: " & str.ToString)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Ed.WriteMessage("De 3d polyline is niet via de genio importer ingelezen!")
            End Try

            ' Commit ends the transaction even though nothing was changed.
            Tm.Commit()
        End Using

    End Sub

    <CommandMethod("ALVAVEX_ExportPipesTo3DPoly")>
    Public Sub Dalvivo_ExportPipesTo3DPoly()

        '##################################################################################################
        '########################## Load the form that lists all the available networks ###################
        '#################################################################################################
        Dim ExportPipeNetworkForm As New ExportPipeNetworks

        'Create civil document object
        Dim CivDoc As CivilDocument = ALVAVEX_Basics.ALVAVEX_CivilDoc

        Using Tm As Transaction = ALVAVEX_Basics.ALVAVEX_StartTrans()

            Dim PipeNetworkIds As ObjectIdCollection = CivDoc.GetPipeNetworkIds

            For Each PipeNetworkId As ObjectId In PipeNetworkIds

                Dim PipeNetwork As Network = DirectCast(Tm.GetObject(PipeNetworkId, OpenMode.ForRead), Network)

                ' Only the network names go into the list, in the order GetPipeNetworkIds returns
                ' them.
                ExportPipeNetworkForm.CheckedListBox1.Items.Add(PipeNetwork.Name.ToString)

            Next

            ' The transaction is closed before the dialog opens, so no network object stays open
            ' while the form is shown.
            Tm.Commit()
        End Using

        ALVAVEX_Basics.ALVAVEX_ShowModalDialog(ExportPipeNetworkForm)

    End Sub


End Class
