' Shared helpers for Civil 3D commands. Prompts ask the user for a point, a positive integer,
' polylines, one 3D polyline or a TIN surface. Name lookups turn a surface, alignment, profile or
' sample line group name into its ObjectId. Small utilities read a block position, add a layer,
' measure a plan distance and read a text label from a polyline's extension dictionary. Most
' database work runs inside a transaction from ALVAVEX_StartTrans, and the name lookups open
' objects with ObjectId.GetObject, which relies on that transaction being on top. A lookup returns
' the default ObjectId (ObjectId.Null) when no name matches, and the last match when several do.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports AcBr = Autodesk.AutoCAD.BoundaryRepresentation
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcCm = Autodesk.AutoCAD.Colors
Imports Autodesk.Civil.ApplicationServices

''' <summary>
''' All members are Shared, so they are called without an instance, as ALVAVEX_FunctiesPline2Alm
''' does through its Imports of this class.
''' </summary>
Public Class ALVAVEX_FunctiesAlgemeen

    ''' <summary>
    ''' Geef 3DPoint (Point3d)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPoint() As Point3d
        Dim s_Editor As Editor = ALVAVEX_Editor()
        ' The leading vbLf starts the prompt on a fresh command-line line.
        Dim Ptopt As PromptPointOptions = New PromptPointOptions(vbLf & "Insertion Point: ")

        Dim Ptres As PromptPointResult

        Ptres = s_Editor.GetPoint(Ptopt.Message)
        GetPoint = Ptres.Value
    End Function

    ''' <summary>
    ''' Geef 3DPoint (Point3d) van een Block Reference (PromptEntityResult)
    ''' </summary>
    ''' <param name="s_PER"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBlockInsertionpoint(s_PER As PromptEntityResult) As Point3d
        ' The picked entity is opened read-only and cast with TryCast; when Status is not OK
        ' nothing is assigned, and the function returns the default Point3d, which is the origin.
        Using s_Trans As Transaction = ALVAVEX_StartTrans()
            If s_PER.Status = PromptStatus.OK Then
                Dim blkRef As BlockReference = TryCast(s_Trans.GetObject(s_PER.ObjectId, OpenMode.ForRead), BlockReference)
                GetBlockInsertionpoint = blkRef.Position
            End If
            ' Nothing is modified, so this Commit keeps no changes; it only ends the transaction
            ' normally.
            s_Trans.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Create new Layer
    ''' </summary>
    ''' <param name="s_LayerNaam"></param>
    ''' <param name="s_LayerColor"></param>
    ''' <remarks></remarks>
    Public Shared Sub CreateLayer(ByVal s_LayerNaam As String, ByVal s_LayerColor As Integer)
        Using s_Trans As Transaction = ALVAVEX_StartTrans()
            Dim s_layTab As LayerTable
            s_layTab = s_Trans.GetObject(ALVAVEX_WorkingDB.LayerTableId, OpenMode.ForRead)

            ' An existing layer with this name is left as it is, colour included; Commit is then
            ' skipped, and the unchanged transaction is discarded when the Using ends.
            If s_layTab.Has(s_LayerNaam) = False Then
                Dim s_layTabRec As New LayerTableRecord
                ' s_LayerColor is an AutoCAD Color Index; CShort throws an OverflowException for
                ' values outside the Short range.
                s_layTabRec.Color = AcCm.Color.FromColorIndex(AcCm.ColorMethod.ByAci, CShort(s_LayerColor))
                s_layTabRec.Name = s_LayerNaam
                ' The table was opened for read; UpgradeOpen switches it to write only when a
                ' record is really going to be added.
                s_layTab.UpgradeOpen()
                s_layTab.Add(s_layTabRec)
                ' The new record must be registered with the transaction so that it is committed
                ' along with it.
                s_Trans.AddNewlyCreatedDBObject(s_layTabRec, True)
                s_Trans.Commit()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' User Integer Input
    ''' </summary>
    ''' <param name="sPrompt"></param>
    ''' <param name="DefaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_GetUserInputInteger(ByRef sPrompt As String, Optional ByRef DefaultValue As Integer = 0) As Integer
        Dim ed As Editor
        ed = Core.Application.DocumentManager.MdiActiveDocument.Editor

        Dim pIntOpts As Autodesk.AutoCAD.EditorInput.PromptIntegerOptions
        ' vbCrLf puts the prompt on its own line.
        pIntOpts = New PromptIntegerOptions(vbCrLf & sPrompt)
        ' Together these three options accept only positive integers at the prompt.
        pIntOpts.AllowNegative = False
        pIntOpts.AllowNone = False
        pIntOpts.AllowZero = False
        pIntOpts.UseDefaultValue = True
        pIntOpts.DefaultValue = DefaultValue

        Dim pIntRes As PromptIntegerResult
        pIntRes = ed.GetInteger(pIntOpts)

        If pIntRes.Status <> PromptStatus.OK Then
            Return vbNullString
        End If

        Return pIntRes.Value

    End Function

    ''' <summary>
    ''' Open window to select polylines
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPolylines() As ObjectIdCollection

        Dim thisEditor As Editor = ALVAVEX_Editor()
        Dim polyOptions As PromptSelectionOptions = _
                            New PromptSelectionOptions

        Using thisTransaction As Transaction = ALVAVEX_StartTrans()
            ' The DXF start name POLYLINE matches old-style 2D and 3D polyline entities;
            ' lightweight polylines have the DXF name LWPOLYLINE and are filtered out.
            Dim polyFilter(0) As TypedValue
            ' Alleen polylines weergeven
            polyFilter(0) = _
                New TypedValue(DxfCode.Start, "POLYLINE")
            Dim polyFilterObj As SelectionFilter = _
                New SelectionFilter(polyFilter)

            polyOptions.MessageForAdding = vbLf & "Selecteer 3D polylines"
            polyOptions.MessageForRemoval = vbLf & "Verwijder 3D polylines"


            Dim polyResult As PromptSelectionResult = _
                thisEditor.GetSelection(polyOptions, polyFilterObj)

            ' Value is Nothing when the selection gives no result; returning here leaves the Using
            ' without Commit, which discards the unchanged transaction.
            If IsNothing(polyResult.Value) Then
                Return Nothing
            End If
            ' ObjectIds, unlike opened objects, remain usable after the transaction ends, so the
            ' collection can be returned after Commit.
            Dim myOIDcol As New ObjectIdCollection(polyResult.Value.GetObjectIds)

            thisTransaction.Commit()

            Return myOIDcol
        End Using

    End Function

    ''' <summary>
    ''' Method to get the distance between 2points
    ''' </summary>
    ''' <param name="x1"></param>
    ''' <param name="x2"></param>
    ''' <param name="y1"></param>
    ''' <param name="y2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDistance(ByRef x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double) As Double
        ' Plan distance, with Z ignored. Note the argument order x1, x2, y1, y2 rather than point
        ' by point; for example x1=0, x2=3, y1=0, y2=4 gives Sqrt(9+16) = 5.
        Return Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
    End Function

    ''' <summary>
    ''' Select a 3D polyline and return the ObjectID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Select3DPolyline() As ObjectId
        Dim thisEditor As Editor = ALVAVEX_Editor()
        Dim polyOptions As PromptEntityOptions = New PromptEntityOptions(vbLf & "Selecteer 3D Polyline: ")

        polyOptions.SetRejectMessage(vbLf & "Geselecteerd object is geen 3D polyline!")
        ' True asks for an exact class match, so only Polyline3d itself passes, not classes
        ' derived from it.
        polyOptions.AddAllowedClass(GetType(Polyline3d), True)
        Dim polyResult As PromptEntityResult = thisEditor.GetEntity(polyOptions)

        If polyResult.Status = PromptStatus.OK Then
            Return polyResult.ObjectId
        Else
            ' Nothing converts to the default ObjectId, which equals ObjectId.Null, so callers can
            ' test IsNull after a cancelled pick.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Open Window to select a TinSurface
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_SelectSurface() As ObjectId
        Dim ed As Editor = ALVAVEX_Editor()
        Dim oPromptSurfaceOptions1 As PromptEntityOptions = New PromptEntityOptions(vbLf & "Selecteer TINSurface: ")
        oPromptSurfaceOptions1.SetRejectMessage(vbLf & "Geselecteerd object is geen TINSurface!")
        ' Both TIN surfaces and TIN volume surfaces are accepted, each by exact class.
        oPromptSurfaceOptions1.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinSurface), True)
        oPromptSurfaceOptions1.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinVolumeSurface), True)
        Dim oTinSurfPrompt As PromptEntityResult = ed.GetEntity(oPromptSurfaceOptions1)
        If oTinSurfPrompt.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        End If
        Return oTinSurfPrompt.ObjectId
    End Function

    ''' <summary>
    ''' Get ObjectID of Surface with Name
    ''' </summary>
    ''' <param name="s_SurfaceNaam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_GetSurfaceObjectIdByName(ByVal s_SurfaceNaam As String) As ObjectId
        Dim s_CivilDoc As CivilDocument = ALVAVEX_CivilDoc

        Dim s_SurfaceOIDcol As ObjectIdCollection = s_CivilDoc.GetSurfaceIds
        Dim s_SurfaceOID As ObjectId

        ' The transaction gives ObjectId.GetObject below a top transaction to open through;
        ' nothing is changed, so the Using ends without Commit.
        Using s_Trans As Transaction = ALVAVEX_StartTrans()

            ' Every surface is visited with no early exit, and later matches overwrite earlier
            ' ones, so with duplicate names the last id in GetSurfaceIds order is returned.
            For Each s_SurfaceID As ObjectId In s_SurfaceOIDcol
                Dim s_Surface As Autodesk.Civil.DatabaseServices.Surface = _
                            CType(s_SurfaceID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)

                Dim s_SurfaceName = s_Surface.Name
                If s_SurfaceNaam = s_SurfaceName Then
                    s_SurfaceOID = s_SurfaceID
                End If
            Next

        End Using
        Return s_SurfaceOID
    End Function

    ''' <summary>
    ''' Get ObjectID of Alignment with Name
    ''' </summary>
    ''' <param name="s_AlignmentNaam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_GetAlignmentObjectIdByName(ByVal s_AlignmentNaam As String) As ObjectId
        Dim s_CivilDoc As CivilDocument = ALVAVEX_CivilDoc
        Dim s_AlignmentOIDcol As ObjectIdCollection = s_CivilDoc.GetAlignmentIds()
        Dim s_AlignmentOID As ObjectId

        Using s_Trans As Transaction = ALVAVEX_StartTrans()

            ' This follows the same pattern as the surface lookup: the last alignment with the
            ' name wins, and ObjectId.Null is returned if none has it.
            For Each s_AlignmentID As ObjectId In s_AlignmentOIDcol
                Dim s_Alignment As Autodesk.Civil.DatabaseServices.Alignment = _
                    CType(s_AlignmentID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                Dim s_AlmName = s_Alignment.Name

                If s_AlignmentNaam = s_AlmName Then
                    s_AlignmentOID = s_AlignmentID
                End If

            Next

        End Using
        Return s_AlignmentOID
    End Function

    ''' <summary>
    ''' Get ObjectId of Profile with Name
    ''' </summary>
    ''' <param name="s_AlignmentNaam"></param>
    ''' <param name="s_ProfileNaam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_GetProfileObjectIdByName(ByVal s_AlignmentNaam As String, ByVal s_ProfileNaam As String) As ObjectId
        Dim s_CivilDoc As CivilDocument = ALVAVEX_CivilDoc
        Dim s_AlignmentOIDCol As ObjectIdCollection = s_CivilDoc.GetAlignmentIds
        Dim s_ProfielOID As ObjectId

        Using s_Trans As Transaction = ALVAVEX_StartTrans()

            For Each s_AlignmentID As ObjectId In s_AlignmentOIDCol
                Dim s_Alignment As Autodesk.Civil.DatabaseServices.Alignment = _
                    CType(s_AlignmentID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                Dim s_AlmName = s_Alignment.Name

                ' Profiles are searched only under alignments with the given name; if two
                ' alignments share that name, a matching profile under the later one replaces an
                ' earlier match.
                If s_AlignmentNaam = s_AlmName Then
                    Dim s_ProfileOIDcol As ObjectIdCollection = s_Alignment.GetProfileIds

                    For Each s_ProfileID As ObjectId In s_ProfileOIDcol
                        Dim s_Profile As Autodesk.Civil.DatabaseServices.Profile = _
                            CType(s_ProfileID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                        Dim s_ProfName = s_Profile.Name

                        If s_ProfileNaam = s_ProfName Then
                            s_ProfielOID = s_ProfileID
                        End If
                    Next
                End If
            Next
        End Using
        Return s_ProfielOID
    End Function

    ''' <summary>
    ''' Get ObjectID of SampleLineGroup with Name
    ''' </summary>
    ''' <param name="s_AlignmentNaam"></param>
    ''' <param name="s_SampleLineGroupNaam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_GetSampleLineGroupObjectIdByName(ByVal s_AlignmentNaam As String, ByVal s_SampleLineGroupNaam As String) As ObjectId
        Dim s_CivilDoc As CivilDocument = ALVAVEX_CivilDoc
        Dim s_AlignmentOIDCol As ObjectIdCollection = s_CivilDoc.GetAlignmentIds
        Dim s_SampleLineGroupID As ObjectId

        Using s_Trans As Transaction = ALVAVEX_StartTrans()
            For Each s_AlignmentID As ObjectId In s_AlignmentOIDCol
                Dim s_Alignment As Autodesk.Civil.DatabaseServices.Alignment = _
                    CType(s_AlignmentID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                Dim s_AlmName = s_Alignment.Name

                ' Sample line groups are searched only under alignments with the given name; the
                ' last group with the given name is kept.
                If s_AlignmentNaam = s_AlmName Then
                    Dim s_SampleLineGroupOIDcol As ObjectIdCollection = s_Alignment.GetSampleLineGroupIds

                    For Each s_SLGroupID As ObjectId In s_SampleLineGroupOIDcol
                        Dim s_SampleLineGroup As Autodesk.Civil.DatabaseServices.SampleLineGroup = _
                            CType(s_SLGroupID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.SampleLineGroup)

                        Dim s_SLGroupName = s_SampleLineGroup.Name

                        If s_SampleLineGroupNaam = s_SLGroupName Then
                            s_SampleLineGroupID = s_SLGroupID
                        End If
                    Next
                End If
            Next
        End Using
        Return s_SampleLineGroupID
    End Function

    ''' <summary>
    ''' Get Label as string of MXProduct Label
    ''' </summary>
    ''' <param name="s_pline"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ALVAVEX_GetMxStringLabel(ByVal s_pline As ObjectId) As String
        Dim s_Editor As Editor = ALVAVEX_Editor()
        ' This GetObject runs before the method's own transaction starts, so it opens through
        ' whatever transaction is already on top, for example the one in AlmFromPline.
        Dim s_MxPline As Polyline3d = s_pline.GetObject(OpenMode.ForRead)

        Using s_Trans As Transaction = ALVAVEX_StartTrans()

            ' The polyline must have an extension dictionary that holds an Xrecord under the key
            ' passed to GetAt.
            Dim s_ExtDict As DBDictionary = s_Trans.GetObject(s_MxPline.ExtensionDictionary, OpenMode.ForRead, False)
            Dim s_MxXdict As Xrecord = s_Trans.GetObject(s_ExtDict.GetAt("MXGENIO1"), OpenMode.ForRead, False)

            ' The Xrecord's data is turned into its text form and cut at every ')'. The fourth
            ' piece, minus its first three characters, becomes the label. Fewer than four pieces
            ' raise IndexOutOfRangeException, and a fourth piece shorter than three characters
            ' raises ArgumentOutOfRangeException.
            Dim s_GetDict As String() = Split(s_MxXdict.Data.ToString(), ")")
            Dim s_GetLabel As String = s_GetDict(3).Substring(3)

            Return s_GetLabel.ToString()
        End Using

    End Function
End Class
