' Writes the data in GEFWaarden into the active Civil 3D drawing as point groups, COGO points and
' a block of drawn graphs. Point groups filter COGO points by raw description. The layer-name
' groups match the descriptions CreateC3DPoints writes from column 4, and the Maaiveld group
' matches the text CreateC3DLocation writes. Points sit at XCoord and YCoord below the elevation
' ZCoord. ProjectC3DPointsOnProfileView and TekenGrafieken both find their profile view by
' splitting LP at "/" into an alignment name and a view name. The methods share AcadDoc, CivilDoc
' and m_tm, and each drawing change runs in a transaction that is committed before its Using ends;
' most failures go to a message box instead of the caller.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Holds only shared methods and no fields of its own. The data and settings it uses, such as
''' GEFWaarden, the coordinates, LP, the scales and the colours, are read from outside at the moment
''' of each call.
''' </summary>
Public Class C3D_Functions
    ''' <summary>
    ''' Adds a point group named Maaiveld that gathers every point whose raw description starts with
    ''' Maaiveld, which is how CreateC3DLocation labels its point. Unlike CreateC3DPointGroups, it
    ''' does not first look for an existing group of that name.
    ''' </summary>
    Public Shared Function CreateC3DPointGroupsMaaiveld() As Boolean
        Try
            ' The lock is taken before the transaction starts and released only after the Using
            ' has ended the transaction, so the whole change happens while the document is locked.
            Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
            Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                ' PointGroups.Add creates the group and returns its id. The group's filter is then
                ' set on the object opened for write on the next line.
                Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Maaiveld")
                ' ObjectId.GetObject opens the group through the active top transaction, so it
                ' only works while m_tr is open.
                Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                ' The trailing * makes this a prefix match. A description such as "Maaiveld S01",
                ' which CreateC3DLocation writes for S01.gef, is included.
                PointGroupQuery.IncludeRawDescriptions = "Maaiveld*"
                acadDBPGToUpDate.SetQuery(PointGroupQuery)
                ' Update evaluates the new query at once, so points already in the drawing join
                ' the group without waiting for a later UpdateAllPointGroups.
                acadDBPGToUpDate.Update()
                ' Without this Commit, leaving the Using would roll back the new group and its
                ' query.
                m_tr.Commit()
            End Using
            acadDocLock.Dispose()
        Catch ex As Exception
            ' The message is only shown to the user; the return value is the same whether the
            ' group was made or not.
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Makes sure a point group exists for each of the six names listed below, each with a query on
    ''' its own name. For each name, the method scans the existing groups and adds the group only
    ''' when none matched, so repeated calls create no second group of the same name. Nothing
    ''' happens unless Civil3DObtained returns True.
    ''' </summary>
    Public Shared Function CreateC3DPointGroups() As Boolean
        ' "Zand","Zand-Los","Klei-Slap","Klei-Zandig","Veen","Leem-Stijf"
        If Civil3DObtained() Then
            ' One flag serves all six names. It is reset to False before each scan, so a match for
            ' one name never stops the add of another.
            Dim CivilPointGroupExists As Boolean = False

            ' The scan and the add sit in separate Try blocks. A failed scan is ignored here,
            ' which leaves the flag False, so the add is still attempted.
            Try
                CivilPointGroupExists = False
                Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                    ' Each group is read in turn, and the scan stops at the first one whose name
                    ' equals the wanted name as a plain string comparison.
                    For Each acadObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId In CivilDoc.PointGroups
                        Dim acadPG As Autodesk.Civil.DatabaseServices.PointGroup = m_tr.GetObject(acadObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If acadPG.Name = "Zand" Then
                            CivilPointGroupExists = True
                            Exit For
                        End If
                    Next
                End Using
            Catch ex As Exception

            End Try
            Try
                ' CreateC3DPoints gives each point its column 4 layer name as raw description. A
                ' query on that same name, without a wildcard, therefore collects those points in
                ' the matching group.
                If Not CivilPointGroupExists Then '................Zand
                    Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                    Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                        Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Zand")
                        Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                        PointGroupQuery.IncludeRawDescriptions = "Zand"
                        acadDBPGToUpDate.SetQuery(PointGroupQuery)
                        acadDBPGToUpDate.Update()
                        m_tr.Commit()
                    End Using
                    ' Released after the Using, so the new group is committed before the document
                    ' is unlocked.
                    acadDocLock.Dispose()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            '......................Zand-Los
            Try
                ' The same scan-then-add pair repeats for each remaining name, and only the name
                ' text changes. A renamed layer needs the Name comparison, the Add and the query
                ' string changed together.
                CivilPointGroupExists = False
                Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                    For Each acadObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId In CivilDoc.PointGroups
                        Dim acadPG As Autodesk.Civil.DatabaseServices.PointGroup = m_tr.GetObject(acadObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If acadPG.Name = "Zand-Los" Then
                            CivilPointGroupExists = True
                            Exit For
                        End If
                    Next
                End Using
            Catch ex As Exception

            End Try
            Try
                If Not CivilPointGroupExists Then
                    Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                    Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                        Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Zand-Los")
                        Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                        PointGroupQuery.IncludeRawDescriptions = "Zand-Los"
                        acadDBPGToUpDate.SetQuery(PointGroupQuery)
                        acadDBPGToUpDate.Update()
                        m_tr.Commit()
                    End Using
                    acadDocLock.Dispose()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            '........................Klei-Slap
            Try
                CivilPointGroupExists = False
                ' From Klei-Slap on, each scan holds its own document lock and releases it before
                ' the add takes a new one.
                Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                    For Each acadObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId In CivilDoc.PointGroups
                        Dim acadPG As Autodesk.Civil.DatabaseServices.PointGroup = m_tr.GetObject(acadObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If acadPG.Name = "Klei-Slap" Then
                            CivilPointGroupExists = True
                            Exit For
                        End If
                    Next
                End Using
                acadDocLock.Dispose()
            Catch ex As Exception

            End Try
            Try
                If Not CivilPointGroupExists Then
                    Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                    Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                        Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Klei-Slap")
                        Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                        PointGroupQuery.IncludeRawDescriptions = "Klei-Slap"
                        acadDBPGToUpDate.SetQuery(PointGroupQuery)
                        acadDBPGToUpDate.Update()
                        m_tr.Commit()
                    End Using
                    acadDocLock.Dispose()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            '.........................Klei-Zandig
            Try
                ' The same pair for Klei-Zandig; from here on, a failed scan is also shown in a
                ' message box.
                CivilPointGroupExists = False
                Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                    For Each acadObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId In CivilDoc.PointGroups
                        Dim acadPG As Autodesk.Civil.DatabaseServices.PointGroup = m_tr.GetObject(acadObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If acadPG.Name = "Klei-Zandig" Then
                            CivilPointGroupExists = True
                            Exit For
                        End If
                    Next
                End Using
                acadDocLock.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Try
                If Not CivilPointGroupExists Then
                    Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                    Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                        Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Klei-Zandig")
                        Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                        PointGroupQuery.IncludeRawDescriptions = "Klei-Zandig"
                        acadDBPGToUpDate.SetQuery(PointGroupQuery)
                        acadDBPGToUpDate.Update()
                        m_tr.Commit()
                    End Using
                    acadDocLock.Dispose()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            '.....................Veen
            Try
                ' The same pair for Veen.
                CivilPointGroupExists = False
                Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                    For Each acadObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId In CivilDoc.PointGroups
                        Dim acadPG As Autodesk.Civil.DatabaseServices.PointGroup = m_tr.GetObject(acadObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If acadPG.Name = "Veen" Then
                            CivilPointGroupExists = True
                            Exit For
                        End If
                    Next
                End Using
                acadDocLock.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Try
                If Not CivilPointGroupExists Then
                    Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                    Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                        Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Veen")
                        Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                        PointGroupQuery.IncludeRawDescriptions = "Veen"
                        acadDBPGToUpDate.SetQuery(PointGroupQuery)
                        acadDBPGToUpDate.Update()
                        m_tr.Commit()
                    End Using
                    acadDocLock.Dispose()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            '.........................Leem-Stijf
            Try
                ' The same pair for Leem-Stijf, the last of the six names.
                CivilPointGroupExists = False
                Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                    For Each acadObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId In CivilDoc.PointGroups
                        Dim acadPG As Autodesk.Civil.DatabaseServices.PointGroup = m_tr.GetObject(acadObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If acadPG.Name = "Leem-Stijf" Then
                            CivilPointGroupExists = True
                            Exit For
                        End If
                    Next
                End Using
                acadDocLock.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Try
                If Not CivilPointGroupExists Then
                    Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                    Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                        Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Leem-Stijf")
                        Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                        PointGroupQuery.IncludeRawDescriptions = "Leem-Stijf"
                        acadDBPGToUpDate.SetQuery(PointGroupQuery)
                        acadDBPGToUpDate.Update()
                        m_tr.Commit()
                    End Using
                    acadDocLock.Dispose()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Places a COGO point at each soil layer boundary found in column 4 of GEFWaarden. The point
    ''' sits at (XCoord, YCoord), at ZCoord minus the depth in column 0, and gets the layer name as
    ''' raw description. A new name counts as a boundary only when the following rows confirm it;
    ''' see ControleDieptelaagdikte. With puntProjectie True, each placed point is also drawn on the
    ''' profile view named in LP.
    ''' </summary>
    Public Shared Function CreateC3DPoints(puntProjectie As Boolean) As Boolean
        Try
            ' This is the number of following rows that must carry a new name before it counts as
            ' a boundary. E.g. Controlediepte 0.5 and Laagdikte 0.2 give Ceiling(2.5) = 3 rows.
            Dim ControleDieptelaagdikte As Double = Math.Ceiling(Controlediepte / Laagdikte)
            Dim aantal As Double = 0
            ' Loop counter and row index. The forward scan below also moves it, and in Visual
            ' Basic a change to the For variable inside the loop carries into the next pass.
            Dim ix As Short
            ' Name of the layer accepted last; an empty value means no layer has been seen yet.
            Dim vorigSondeerlaagNr As String = ""
            Dim vorigZ As Double = 0
            ' Hold the candidate name and its depth while the forward scan checks them.
            Dim nuvorigsondeerlaag As String = ""
            Dim nuvorigZ As Double = 0
            Dim pointCogo As Autodesk.Civil.DatabaseServices.CogoPoint
            Dim split As Boolean = False
            ' The loop therefore covers rows 0 to Count - 2. The last row is never a candidate
            ' itself, although the scan can read it. E.g. 10 rows give ix from 0 to 8; with 0 or 1
            ' rows the loop does not run.
            aantal = GEFWaarden.Rows.Count - 1
            For ix = 0 To aantal - 1
                Dim row As DataRow = GEFWaarden.Rows.Item(ix)
                If Not IsDBNull(row.Item(4)) Then
                    ' Row 0 only seeds the current layer. The placement block below requires ix <>
                    ' 0, so row 0's layer gets no point, and later rows that repeat it are passed
                    ' over.
                    If ix = 0 Then
                        vorigZ = row.Item(0)
                        vorigSondeerlaagNr = row.Item(4)
                        split = True
                    End If
                End If
                If ix <> 0 AndAlso Not IsDBNull(row.Item(4)) Then
                    ' The first named row after unnamed rows at the top becomes the current layer
                    ' and gets its point at once, without the forward check.
                    If vorigSondeerlaagNr = "" Then
                        vorigSondeerlaagNr = row.Item(4)
                        vorigZ = row.Item(0)
                        split = True
                    Else
                        ' Once a current layer exists, this path places nothing; changes of name
                        ' are handled further down.
                        split = False
                    End If
                    If split Then
                        Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                        Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                            Dim p(0) As Point3d
                            ' Abs makes the depth count downward whatever its sign. ZCoord 1.2
                            ' with depth 3.5 or -3.5 both give elevation -2.3.
                            p(0) = New Point3d(XCoord, YCoord, ZCoord - Math.Abs(row.Item(0)))
                            Dim pntColl As New Point3dCollection(p)
                            Dim cogoPntColl As Autodesk.Civil.DatabaseServices.CogoPointCollection = CivilDoc.CogoPoints
                            ' A single point goes in, so the returned collection holds one id,
                            ' which Item(0) picks.
                            Dim pointID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = cogoPntColl.Add(pntColl, row.Item(4).ToString, True)
                            Dim oCogoPointID As Autodesk.AutoCAD.DatabaseServices.ObjectId = pointID.Item(0)
                            ' Kept in pointCogo so the point can be handed to the projection after
                            ' this transaction has committed.
                            pointCogo = oCogoPointID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            m_tr.Commit()
                            ' Refreshes every point group, so the group whose query equals this
                            ' description picks up the new point.
                            CivilDoc.PointGroups.UpdateAllPointGroups()
                        End Using
                        acadDocLock.Dispose()
                        If puntProjectie Then
                            ' Runs after the lock has been released. The projection opens its own
                            ' lock and transaction.
                            ProjectC3DPointsOnProfileView(pointCogo)
                        End If
                    End If
                    ' Unless the row's name is an empty string, vorigSondeerlaagNr has been filled
                    ' by this point. The test then only asks whether the row repeats the current
                    ' layer, and in that case nothing is done.
                    If Not vorigSondeerlaagNr = "" And row.Item(4) = vorigSondeerlaagNr Then
                    Else
                        nuvorigsondeerlaag = row.Item(4)
                        nuvorigZ = row.Item(0)
                        ' Distance from the candidate row to the row being checked, starting with
                        ' the next row.
                        Dim volgendL As Short = 1
                        Dim switch As Boolean = False
                        ' Scans forward from the candidate row. A row with no name, or the end of the
                        ' table, stops the scan and keeps the result so far; with no match yet, there
                        ' is no boundary. A different name rejects the candidate.
                        While volgendL <= ControleDieptelaagdikte AndAlso ix + volgendL < GEFWaarden.Rows.Count
                            Dim volgendeRow As DataRow = GEFWaarden.Rows.Item(ix + volgendL)
                            If IsDBNull(volgendeRow.Item(4)) Then
                                Exit While
                            Else
                                ' Each matching row confirms the candidate so far and moves the
                                ' check one row further.
                                If volgendeRow.Item(4) = nuvorigsondeerlaag Then
                                    switch = True
                                    volgendL += 1
                                Else
                                    switch = False
                                    ' ix now points at the row that differs, and the For step adds
                                    ' one more. E.g. candidate at row 5, row 6 matches and row 7
                                    ' differs: ix becomes 7, and the next pass starts at row 8, so
                                    ' rows 6 and 7 are never candidates.
                                    ix += volgendL
                                    Exit While
                                End If
                            End If
                        End While
                        ' Once accepted, the candidate becomes the current layer. Its point goes
                        ' at the candidate row's depth, not at the confirming rows. E.g. rows 6 to
                        ' 9 named Veen with 3 required rows: rows 7, 8 and 9 match, and the point
                        ' sits at row 6's depth.
                        If switch Then
                            vorigSondeerlaagNr = nuvorigsondeerlaag
                            Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
                            Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                                Dim p(0) As Point3d
                                ' Here the depth is used as stored, without Abs. ZCoord 1.2 and
                                ' depth 4 give elevation -2.8.
                                p(0) = New Point3d(XCoord, YCoord, ZCoord - nuvorigZ)
                                Dim pntColl As New Point3dCollection(p)
                                Dim cogoPntColl As Autodesk.Civil.DatabaseServices.CogoPointCollection = CivilDoc.CogoPoints
                                ' row still refers to the candidate row, so its name equals
                                ' nuvorigsondeerlaag.
                                Dim pointID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = cogoPntColl.Add(pntColl, row.Item(4).ToString, True)
                                Dim oCogoPointID As Autodesk.AutoCAD.DatabaseServices.ObjectId = pointID.Item(0)
                                pointCogo = oCogoPointID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                m_tr.Commit()
                                CivilDoc.PointGroups.UpdateAllPointGroups()
                            End Using
                            acadDocLock.Dispose()
                            If puntProjectie Then
                                ProjectC3DPointsOnProfileView(pointCogo)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Points added before the failure remain, because each one had its own committed
            ' transaction. The remaining rows are not processed.
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Places one COGO point at ZCoord minus the absolute depth of the first row. Its description
    ''' is Maaiveld plus the file name without folder or extension, e.g. "Maaiveld S01" for S01.gef,
    ''' which the Maaiveld* group gathers. Returns True even when placing the point failed.
    ''' </summary>
    Public Shared Function CreateC3DLocation(Geffile As String) As Boolean
        Try
            Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
            Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                ' An empty table makes Item(0) throw; the message is shown and no point is added.
                Dim voorsterow As DataRow = GEFWaarden.Rows.Item(0)
                Dim p(0) As Point3d
                p(0) = New Point3d(XCoord, YCoord, ZCoord - Math.Abs(voorsterow.Item(0)))
                Dim pntColl As New Point3dCollection(p)
                Dim cogoPntColl As Autodesk.Civil.DatabaseServices.CogoPointCollection = CivilDoc.CogoPoints
                cogoPntColl.Add(pntColl, "Maaiveld " & System.IO.Path.GetFileNameWithoutExtension(Geffile), True)
                m_tr.Commit()
                ' Runs after Commit, so the group queries see the committed point.
                CivilDoc.PointGroups.UpdateAllPointGroups()
            End Using
            acadDocLock.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Draws a marker, the raw description and the elevation in model space, at the spot the COGO
    ''' point takes in the graph of the profile view named in LP. The alignment turns the point's
    ''' easting and northing into a station, and the view turns that station and the elevation into
    ''' drawing coordinates. E.g. LP "A1/PV1" means alignment A1 and its view PV1.
    ''' </summary>
    Public Shared Function ProjectC3DPointsOnProfileView(oPoint As Autodesk.Civil.DatabaseServices.CogoPoint) As Boolean
        Dim LPDelen() As String
        Try
            ' A value without "/" has no LPDelen(1), so the profile view search throws.
            LPDelen = GEFAnalyser.LP.Split("/")
            ' Unlike most methods here, the lock is held in a Using, so it is also released when
            ' an exception leaves the block.
            Using acadDocLock As DocumentLock = AcadDoc.LockDocument()
            Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                Dim acadObjAlignment As Autodesk.Civil.DatabaseServices.Alignment = Nothing
                Dim acadObjProfileView As Autodesk.Civil.DatabaseServices.ProfileView = Nothing
                ' Zoek de alignment met de aangegeven naam aan de hand van het eerste deel van LP
                Dim alignmentID As ObjectId
                ' When no name matches, the variables are left Nothing, and the use below throws.
                For Each alignmentID In CivilDoc.GetAlignmentIds    ' alle alignments af.
                    acadObjAlignment = alignmentID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If acadObjAlignment.Name = LPDelen(0).ToString Then ' Alignment gevonden; haal Profiles op
                        Dim profileViews As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = acadObjAlignment.GetProfileViewIds
                        Dim profileViewID As ObjectId
                        For Each profileViewID In profileViews
                            acadObjProfileView = profileViewID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            ' A view that does not match is reset to Nothing, so after the loop
                            ' the variable holds the match or Nothing.
                            If acadObjProfileView.Name = LPDelen(1).ToString Then
                                Exit For
                            End If
                            acadObjProfileView = Nothing
                        Next
                        ' The search ends at the first alignment with the wanted name, even if
                        ' none of its views matched.
                        Exit For
                    End If
                    ' Reset so that, when no alignment matches, the last one read is not left in
                    ' the variable.
                    acadObjAlignment = Nothing
                Next
                Dim offset As Double
                Dim station As Double
                Dim projX As Double
                Dim projY As Double
                ' Only the station is used below.
                acadObjAlignment.StationOffset(oPoint.Easting, oPoint.Northing, station, offset)
                ' A point below the view's lowest elevation has no place in the graph. Exiting
                ' inside the Using ends the transaction uncommitted and then releases the lock.
                If acadObjProfileView.ElevationMin > oPoint.Elevation Then
                    MsgBox("Het lengteprofiel heeft een bereik dat kleiner is dan dan de sondeerdiepte. De puntprojectie kan niet uitgevoerd worden.")
                    Exit Function
                End If
                ' projX and projY are graph coordinates inside the view, which can lie far from
                ' the point's real position in plan.
                acadObjProfileView.FindXYAtStationAndElevation(station, oPoint.Elevation, projX, projY)
                Dim acadDB As Autodesk.AutoCAD.DatabaseServices.Database = AcadDoc.Database
                Dim acadBT As Autodesk.AutoCAD.DatabaseServices.BlockTable = m_tr.GetObject(acadDB.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acadBTR As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = m_tr.GetObject(acadBT(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                ' Voeg het punt toe aan de tekening, omdat dat een stuk sneller is dan eerst een polyline te definiëren, dan de offsets er van te nemen en ze dan een voor een in te voeren......
                Dim rekenPunt As Point3d = New Point3d(projX, projY, 0)
                Dim acadPtToPlot As New Autodesk.AutoCAD.DatabaseServices.DBPoint(rekenPunt)
                acadPtToPlot.SetDatabaseDefaults()
                acadBTR.AppendEntity(acadPtToPlot)
                m_tr.AddNewlyCreatedDBObject(acadPtToPlot, True)
                ' Pdmode and Pdsize are database-wide, so they change how every point in the
                ' drawing looks. TekenGrafieken sets Pdmode 2, so whichever method ran last
                ' decides.
                acadDB.Pdmode = 34
                acadDB.Pdsize = 1
                Dim ptDesc As New DBText
                ptDesc.SetDatabaseDefaults()
                ' The description label sits 0.2 right of and 0.2 above the marker, in text 0.5
                ' high.
                ptDesc.Position = New Point3d(projX + 0.2, projY + 0.2, 0)
                ptDesc.Height = 0.5
                ptDesc.TextString = oPoint.RawDescription
                acadBTR.AppendEntity(ptDesc)
                m_tr.AddNewlyCreatedDBObject(ptDesc, True)
                Dim ptDescZ As New DBText
                ' The elevation label sits 0.6 above the description label, 0.8 above the marker.
                ptDescZ.Position = New Point3d(projX + 0.2, projY + 0.8, 0)
                ptDescZ.Height = 0.5
                ptDescZ.TextString = oPoint.Elevation
                acadBTR.AppendEntity(ptDescZ)
                m_tr.AddNewlyCreatedDBObject(ptDescZ, True)
                ' Committed inside both Usings, so the entities are saved before the lock is
                ' released.
                m_tr.Commit()
            End Using
            End Using
        Catch ex As Exception
            ' Exit Function here returns the Boolean default, False.
            MsgBox(ex.Message)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Draws the graphs for one file into a new block named after the file, then inserts that block
    ''' in model space. Each curve starts at the profile-view point of ZCoord: x grows with the
    ''' column value times its scale setting, and y drops with the column 0 depth times the view's
    ''' vertical exaggeration. Scales with labels, legends and an optional grid go into the same
    ''' block. When a block with that name already exists, nothing is drawn.
    ''' </summary>
    Public Shared Function TekenGrafieken(Geffile As String) As Boolean
        Dim TekenKleur As Autodesk.AutoCAD.Colors.Color

        ' Bepaal coordinaten voor lokatie op basis van de sondering

        Dim pointW As Double()
        ' pointW stays at (0,0,0). As both the block origin and the insertion point, it makes the
        ' block contents appear at the drawing coordinates they were built with.
        ReDim pointW(2)
        pointW(0) = 0
        pointW(1) = 0
        pointW(2) = 0

        Dim station As Double
        Dim vofs As Double
        Dim acadObjAlignment As Autodesk.Civil.DatabaseServices.Alignment = Nothing
        Dim acadObjProfileView As Autodesk.Civil.DatabaseServices.ProfileView = Nothing
        Dim ix As Integer
        Dim ix2 As Integer
        Dim maxQc As Double
        Dim maxFs As Double
        Dim maxLf As Double
        Dim qcAsLengte As Double                                    ' Basis vooor de nullijn van de grafieken
        Dim qcVerdeling As Double
        Dim verticalExaggeration As Double
        Dim SondeerTekst As String

        Dim proX As Double
        Dim proY As Double

        ' The layer check runs in its own lock and transaction, both released before the drawing
        ' part starts.
        Dim acadDocLock As DocumentLock = AcadDoc.LockDocument()
        Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
            ' Zet de laag goed
            Dim layerTable As Autodesk.AutoCAD.DatabaseServices.LayerTable =
                m_tm.GetObject(AcadDoc.Database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            If Not layerTable.Has("00_GEFAnalyser") Then
                Dim TekenLayer As New Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
                TekenLayer.Name = "00_GEFAnalyser"

            End If
        End Using
        acadDocLock.Dispose()
        Using acadDocLock3 As DocumentLock = AcadDoc.LockDocument()
        Using m_tr3 As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
            Dim adDb As Autodesk.AutoCAD.DatabaseServices.Database = AcadDoc.Database
            ' This display mode is database-wide and also changes the markers drawn by
            ' ProjectC3DPointsOnProfileView.
            adDb.Pdmode = 2
            Dim AcDbBt As Autodesk.AutoCAD.DatabaseServices.BlockTable = m_tr3.GetObject(adDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            ' The block name is the text after the last backslash. "dir\S01.gef" has Len 11 and
            ' InStrRev 4, so Right keeps 7 characters, "S01.gef". Without a backslash, the whole
            ' string is used.
            If Not AcDbBt.Has(Right(Geffile, Len(Geffile) - InStrRev(Geffile, "\"))) Then
                Dim AcDbBtr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = m_tr3.GetObject(AcDbBt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim AcDbBtrCL As New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                AcDbBtrCL.Origin = New Point3d(pointW(0), pointW(1), pointW(2))
                AcDbBtrCL.Name = Right(Geffile, Len(Geffile) - InStrRev(Geffile, "\"))
                Dim alignmentID As ObjectId
                Dim profileViewStyleId As ObjectId
                Dim LPDelen() As String = GEFAnalyser.LP.Split("/")
                For Each alignmentID In CivilDoc.GetAlignmentIds    ' alle alignments af.
                    ' The same search as in ProjectC3DPointsOnProfileView, except that it also
                    ' reads the vertical exaggeration from the matching view's style.
                    acadObjAlignment = alignmentID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If acadObjAlignment.Name = LPDelen(0).ToString Then ' Alignment gevonden; haal Profiles op
                        Dim profileViews As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = acadObjAlignment.GetProfileViewIds
                        Dim profileViewID As ObjectId
                        For Each profileViewID In profileViews
                            acadObjProfileView = profileViewID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            If acadObjProfileView.Name = LPDelen(1).ToString Then
                                profileViewStyleId = acadObjProfileView.StyleId
                                Dim profileViewStyle As Autodesk.Civil.DatabaseServices.Styles.ProfileViewStyle = profileViewStyleId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                ' Depths are multiplied by the view style's vertical exaggeration
                                ' so the curves match the profile's vertical scale. If no view
                                ' name matches, the view is left Nothing and the use below throws.
                                verticalExaggeration = profileViewStyle.GraphStyle.VerticalExaggeration
                                Exit For
                            End If
                            acadObjProfileView = Nothing
                        Next
                        Exit For
                    End If
                    acadObjAlignment = Nothing
                Next
                ' The ground level ZCoord at the station gives proX and proY, the origin of all
                ' curves and scales.
                acadObjAlignment.StationOffset(XCoord, YCoord, station, vofs)
                ' proX and proY become the origin of every curve, scale, legend and grid line
                ' below.
                acadObjProfileView.FindXYAtStationAndElevation(station, ZCoord, proX, proY)
                Dim grafiekW As Double() = {proX, proY, 0}

                ' Each vertex uses two slots, x then y. Slots 0 and 1 hold the origin, and row n
                ' uses slots 2n+2 and 2n+3. E.g. 50 rows give Aantalpts 101, so slots run from 0
                ' to 101 and the last row uses 100 and 101.
                Dim Aantalpts As Integer = (2 * (GEFWaarden.Rows.Count + 1)) - 1
                Dim valLe(Aantalpts) As Double
                Dim valGr(Aantalpts) As Double
                Dim valLf(Aantalpts) As Double
                ' maxQc and maxLf start at the Double default 0, so values below 0 never change
                ' them.
                maxFs = 1

                Dim LFPolyline, QCPolyline, FSPolyline As Autodesk.AutoCAD.DatabaseServices.Polyline
                Dim PtC As Autodesk.AutoCAD.Geometry.Point2dCollection
                Dim PtF As Autodesk.AutoCAD.Geometry.Point2dCollection
                Dim PtL As Autodesk.AutoCAD.Geometry.Point2dCollection
                PtC = New Autodesk.AutoCAD.Geometry.Point2dCollection
                PtF = New Autodesk.AutoCAD.Geometry.Point2dCollection
                PtL = New Autodesk.AutoCAD.Geometry.Point2dCollection

                LFPolyline = New Autodesk.AutoCAD.DatabaseServices.Polyline
                LFPolyline.SetDatabaseDefaults()
                QCPolyline = New Autodesk.AutoCAD.DatabaseServices.Polyline
                QCPolyline.SetDatabaseDefaults()
                FSPolyline = New Autodesk.AutoCAD.DatabaseServices.Polyline
                FSPolyline.SetDatabaseDefaults()
                ' Teken de LE-grafiek  
                ' Eerst de lijntjes, omdat ze stroken met waarden blanco zijn. (geen waarheden opgeleverd.
                If GEFAnalyser.Aantalkolommen > 2 Then
                    ' In this branch there are three curves: qc from column 1, LF from column 2
                    ' and FS from column 3, all starting at the graph origin.
                    valLe(0) = grafiekW(0)
                    valLe(1) = grafiekW(1)


                    valGr(0) = grafiekW(0)
                    valGr(1) = grafiekW(1)
                    valLf(0) = grafiekW(0)
                    valLf(1) = grafiekW(1)
                    PtC.Add(New Autodesk.AutoCAD.Geometry.Point2d(grafiekW(0), grafiekW(1)))
                    PtF.Add(New Autodesk.AutoCAD.Geometry.Point2d(grafiekW(0), grafiekW(1)))
                    PtL.Add(New Autodesk.AutoCAD.Geometry.Point2d(grafiekW(0), grafiekW(1)))

                    ix2 = 2
                    Try
                        For ix = 0 To GEFWaarden.Rows.Count - 1
                            Dim row As DataRow = GEFWaarden.Rows.Item(ix)
                            ' A missing depth, column 1 or column 2 keeps each curve at its
                            ' previous x. The y follows the depth if it is present and otherwise
                            ' repeats the previous y. A gap therefore draws a vertical run at the
                            ' last value, or a vertex on top of the last one.
                            If (IsDBNull(row.Item(0))) Or (IsDBNull(row.Item(1))) Or (IsDBNull(row.Item(2))) Then
                                valLe(ix2) = valLe(ix2 - 2)
                                valGr(ix2) = valGr(ix2 - 2)
                                valLf(ix2) = valLf(ix2 - 2)
                                If Not IsDBNull(row.Item(0)) Then
                                    valLe(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                                    valGr(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                                    valLf(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))

                                Else
                                    valLe(ix2 + 1) = valLe(ix2 - 1)
                                    valGr(ix2 + 1) = valGr(ix2 - 1)
                                    valLf(ix2 + 1) = valLf(ix2 - 1)

                                End If
                                PtC.Add(New Autodesk.AutoCAD.Geometry.Point2d(valLe(ix2), valLe(ix2 + 1)))
                                PtF.Add(New Autodesk.AutoCAD.Geometry.Point2d(valGr(ix2), valGr(ix2 + 1)))
                                PtL.Add(New Autodesk.AutoCAD.Geometry.Point2d(valLf(ix2), valLf(ix2 + 1)))
                            Else
                                ' A value equal to its column's ColumnVoid marker is handled like
                                ' a missing one, by the same rule.
                                If row.Item(0) = GEFAnalyser.ColumnVoid(0) Or
                                  row.Item(1) = GEFAnalyser.ColumnVoid(1) Or row.Item(2) = GEFAnalyser.ColumnVoid(2) Then
                                    valLe(ix2) = valLe(ix2 - 2)
                                    valGr(ix2) = valGr(ix2 - 2)
                                    valLf(ix2) = valLf(ix2 - 2)
                                    If row.Item(0) <> GEFAnalyser.ColumnVoid(0) Then
                                        valLe(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                                        valGr(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                                        valLf(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))

                                    Else
                                        valLe(ix2 + 1) = valLe(ix2 - 1)
                                        valGr(ix2 + 1) = valGr(ix2 - 1)
                                        valLf(ix2 + 1) = valLf(ix2 - 1)

                                    End If
                                    PtC.Add(New Autodesk.AutoCAD.Geometry.Point2d(valLe(ix2), valLe(ix2 + 1)))
                                    PtF.Add(New Autodesk.AutoCAD.Geometry.Point2d(valGr(ix2), valGr(ix2 + 1)))
                                    PtL.Add(New Autodesk.AutoCAD.Geometry.Point2d(valLf(ix2), valLf(ix2 + 1)))

                                Else

                                    ' x is the origin plus the scaled value; y is the origin minus
                                    ' the depth times the exaggeration. E.g. qc 12 with QcScale
                                    ' 0.5 lies 6 units right, and depth 3 with verticalExaggeration
                                    ' 2 lies 6 units down.
                                    valLe(ix2) = grafiekW(0) + (GEFAnalyser.QcScale * row.Item(1))
                                    valLe(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                                    If maxQc < row.Item(1) Then maxQc = row.Item(1)

                                    ' FS takes column 3 with FsScale, and LF below takes column 2
                                    ' with LfScale; all three curves share the same y for a row.
                                    valGr(ix2) = grafiekW(0) + (GEFAnalyser.FsScale * row.Item(3))
                                    valGr(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                                    ' maxFs starts at 1, so the FS scale always gets at least one
                                    ' interval.
                                    If maxFs < row.Item(3) Then maxFs = row.Item(3)


                                    valLf(ix2) = grafiekW(0) + (GEFAnalyser.LfScale * row.Item(2))
                                    valLf(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                                    ' maxLf keeps the largest column 2 value, which sizes the LF
                                    ' scale.
                                    If maxLf < row.Item(2) Then maxLf = row.Item(2)


                                End If
                                PtC.Add(New Autodesk.AutoCAD.Geometry.Point2d(valLe(ix2), valLe(ix2 + 1)))
                                PtF.Add(New Autodesk.AutoCAD.Geometry.Point2d(valGr(ix2), valGr(ix2 + 1)))
                                PtL.Add(New Autodesk.AutoCAD.Geometry.Point2d(valLf(ix2), valLf(ix2 + 1)))
                            End If
                            ' ix2 moves two slots for every row, whichever branch ran, which keeps
                            ' row n at slots 2n+2 and 2n+3.
                            ix2 += 2
                        Next
                    Catch ex As Exception
                        ' A failing row ends the loop, and the curves keep the vertices collected
                        ' before it.
                        MsgBox(ex.Message)
                    End Try

                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 19)
                    ' The title goes 20 units left of and 13 above the origin, above the three
                    ' scales at heights 1, 5 and 9.
                    grafiekW(0) -= 20
                    grafiekW(1) += 13

                    Dim objTitle As New Autodesk.AutoCAD.DatabaseServices.DBText
                    objTitle.TextString = Right(Geffile, Len(Geffile) - InStrRev(Geffile, "\"))
                    objTitle.Position = New Point3d(grafiekW(0), grafiekW(1), grafiekW(2))
                    objTitle.Height = 1.0
                    ' The new block record collects its entities in memory until it is added to
                    ' the block table at the end.
                    AcDbBtrCL.AppendEntity(objTitle)

                    If GEFAnalyser.tekenLF Then
                        TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(ColorLokaleWrijving.R, ColorLokaleWrijving.G, ColorLokaleWrijving.B)
                        For ix = 0 To PtL.Count() - 1
                            ' Vertices are appended in collection order, so each curve runs from
                            ' the origin down through the rows.
                            LFPolyline.AddVertexAt(ix, PtL.Item(ix), 0, 0, 0)
                        Next
                        LFPolyline.Color = TekenKleur
                        LFPolyline.Layer = LFLayer
                        AcDbBtrCL.AppendEntity(LFPolyline)
                    End If
                    If GEFAnalyser.tekenQC Then
                        TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(GEFAnalyser.ColorPuntDruk.R, ColorPuntDruk.G, ColorPuntDruk.B)
                        For ix = 0 To PtC.Count() - 1
                            QCPolyline.AddVertexAt(ix, PtC.Item(ix), 0, 0, 0)
                        Next
                        QCPolyline.Color = TekenKleur
                        QCPolyline.Layer = QCLayer
                        AcDbBtrCL.AppendEntity(QCPolyline)
                    End If
                    If GEFAnalyser.tekenFS Then
                        TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(ColorWrijvingsgetal.R, ColorWrijvingsgetal.G, ColorWrijvingsgetal.B)
                        For ix = 0 To PtF.Count() - 1
                            FSPolyline.AddVertexAt(ix, PtF.Item(ix), 0, 0, 0)
                        Next
                        FSPolyline.Color = TekenKleur
                        FSPolyline.Layer = FSLayer
                        AcDbBtrCL.AppendEntity(FSPolyline)
                    End If
                Else
                    ' In this branch there is one curve: column 1 against depth. A ColumnVoid
                    ' marker in column 1 repeats both x and y of the previous vertex.
                    valLe(0) = grafiekW(0)
                    valLe(1) = grafiekW(1)
                    PtC.Add(New Autodesk.AutoCAD.Geometry.Point2d(grafiekW(0), grafiekW(1)))
                    ix2 = 2
                    For ix = 0 To GEFAnalyser.GEFWaarden.Rows.Count - 1
                        Dim row As DataRow = GEFAnalyser.GEFWaarden.Rows.Item(ix)

                        If row.Item(1) = GEFAnalyser.ColumnVoid(1) Then
                            valLe(ix2) = valLe(ix2 - 2)
                            valLe(ix2 + 1) = valLe(ix2 - 1)
                        Else
                            valLe(ix2) = grafiekW(0) + (QcScale * row.Item(1))
                            valLe(ix2 + 1) = (grafiekW(1) - (verticalExaggeration * row.Item(0)))
                            If maxQc < row.Item(1) Then maxQc = row.Item(1)
                        End If
                        PtC.Add(New Autodesk.AutoCAD.Geometry.Point2d(valLe(ix2), valLe(ix2 + 1)))
                        ix2 += 2
                    Next

                    ' Titel bevestigen op de tekening
                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 17)
                    ' Here the title sits only 3 above the origin, just over the qc scale labels
                    ' at 1.5.
                    grafiekW(0) -= 20
                    grafiekW(1) += 3

                    Dim objTitle As New Autodesk.AutoCAD.DatabaseServices.DBText
                    objTitle.TextString = Right(Geffile, Len(Geffile) - InStrRev(Geffile, "\"))
                    objTitle.Position = New Point3d(grafiekW(0), grafiekW(1), grafiekW(2))
                    objTitle.Height = 1.0
                    AcDbBtrCL.AppendEntity(objTitle)

                    If GEFAnalyser.tekenQC Then
                        TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(ColorPuntDruk.R, ColorPuntDruk.G, ColorPuntDruk.B)
                        For ix = 0 To PtC.Count() - 1
                            QCPolyline.AddVertexAt(ix, PtC.Item(ix), 0, 0, 0)
                        Next
                        QCPolyline.Color = TekenKleur
                        QCPolyline.Layer = QCLayer
                        AcDbBtrCL.AppendEntity(QCPolyline)
                    End If

                End If
                ' Tekenen als equidistante polylijnen, kan met de VB.NET code om te kunnen komen tot het schalen naar getallen. 09 apr 2013
                If GEFAnalyser.tekenQC Then
                    ' The qc scale at proY + 1 has an axis line, a tick 0.5 tall at the origin,
                    ' offset copies of that tick, and labels 0.5 above the axis.
                    Dim QCLinePlEq As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    QCLinePlEq.SetDatabaseDefaults()
                    Dim QCLinePlh As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    QCLinePlh.SetDatabaseDefaults()
                    Dim Sondeerpunt(2) As Double
                    ' Number of qc scale labels is Ceiling(maxQc / 4) + 1, one for every 4 units of
                    ' value. E.g. maxQc 13.2 gives 5 labels covering 0 to 16. With maxQc 0, only the
                    ' label 0 and a zero-length axis remain.
                    qcVerdeling = Math.Ceiling(maxQc / 4) + 1
                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(GEFAnalyser.ColorPuntDruk.R, ColorPuntDruk.G, ColorPuntDruk.B)
                    ' Both vertices are inserted at index 0, so the second one becomes the first;
                    ' for a straight axis the order makes no difference.
                    QCLinePlh.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 1), 0, 0, 0)
                    QCLinePlh.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX + (GEFAnalyser.QcScale * (qcVerdeling - 1) * 4), proY + 1), 0, 0, 0)
                    ' qcAsLengte keeps the qc axis length for the grid's horizontal zero line; it stays
                    ' 0 when tekenQC is off.
                    qcAsLengte = GEFAnalyser.QcScale * (qcVerdeling - 1) * 4
                    QCLinePlh.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(QCLinePlh)
                    ' Schalen
                    QCLinePlEq.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 0.75), 0, 0, 0)
                    QCLinePlEq.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 1.25), 0, 0, 0)
                    QCLinePlEq.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(QCLinePlEq)
                    Dim coll3 As DBObjectCollection
                    For ix = 1 To (qcVerdeling - 1)
                        ' Each tick is a copy of the first tick offset by ix * QcScale * 4,
                        ' matching the label positions below.
                        coll3 = QCLinePlEq.GetOffsetCurves(ix * GEFAnalyser.QcScale * 4)
                        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In coll3
                            AcDbBtrCL.AppendEntity(ent)
                        Next

                    Next
                    ' Labels run from 0 to qcVerdeling - 1 inclusive, at x = proX + QcScale * 4 *
                    ' ix. E.g. QcScale 0.5 puts them 2 units apart.
                    For ix = 0 To Math.Ceiling(qcVerdeling - 1)
                        Dim SondeerTekstB As New Autodesk.AutoCAD.DatabaseServices.DBText
                        Sondeerpunt(0) = proX + ((GEFAnalyser.QcScale * 4) * ix)
                        Sondeerpunt(1) = proY + 1.5
                        Sondeerpunt(2) = 0
                        ' Labels show the qc value of each tick, 4 * ix, whatever QcScale is.
                        SondeerTekst = 4 * ix
                        SondeerTekstB.TextString = SondeerTekst
                        SondeerTekstB.Position = New Point3d(Sondeerpunt(0), Sondeerpunt(1), Sondeerpunt(2))
                        SondeerTekstB.Height = 1.0
                        SondeerTekstB.Color = TekenKleur
                        AcDbBtrCL.AppendEntity(SondeerTekstB)
                    Next
                End If
                If GEFAnalyser.tekenLF Then
                    ' The LF scale uses the same layout, 4 units higher at proY + 5.
                    Dim LFLinePlEq As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    LFLinePlEq.SetDatabaseDefaults()
                    Dim LFLineplh As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    Dim LFPunt(2) As Double
                    ' The LF scale uses the same scheme as qc, sized from maxLf and spaced with
                    ' LfScale.
                    Dim lfVerdeling As Double = Math.Ceiling(maxLf / 4) + 1
                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(GEFAnalyser.ColorLokaleWrijving.R, ColorLokaleWrijving.G, ColorLokaleWrijving.B)
                    LFLineplh.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 5), 0, 0, 0)
                    LFLineplh.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX + (GEFAnalyser.LfScale * (lfVerdeling - 1) * 4), proY + 5), 0, 0, 0)
                    LFLineplh.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(LFLineplh)
                    LFLinePlEq.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 4.75), 0, 0, 0)
                    LFLinePlEq.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 5.25), 0, 0, 0)
                    LFLinePlEq.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(LFLinePlEq)
                    Dim coll2 As DBObjectCollection
                    ' The tick offsets ix * LfScale * 4 match the label x positions below.
                    For ix = 1 To (lfVerdeling - 1)
                        coll2 = LFLinePlEq.GetOffsetCurves(ix * GEFAnalyser.LfScale * 4)
                        For Each ent2 As Autodesk.AutoCAD.DatabaseServices.Entity In coll2
                            AcDbBtrCL.AppendEntity(ent2)
                        Next

                    Next
                    For ix = 0 To Math.Ceiling(lfVerdeling - 1)
                        Dim SondeerTekstLF As New Autodesk.AutoCAD.DatabaseServices.DBText
                        LFPunt(0) = proX + ((GEFAnalyser.LfScale * 4) * ix)
                        LFPunt(1) = proY + 5.5
                        LFPunt(2) = 0
                        ' Labels show the friction value of each tick, 4 * ix, whatever LfScale is.
                        SondeerTekst = 4.0 * ix
                        SondeerTekstLF.TextString = SondeerTekst
                        SondeerTekstLF.Position = New Point3d(LFPunt(0), LFPunt(1), LFPunt(2))
                        SondeerTekstLF.Height = 1.0
                        SondeerTekstLF.Color = TekenKleur
                        AcDbBtrCL.AppendEntity(SondeerTekstLF)
                    Next
                End If

                If GEFAnalyser.tekenFS Then
                    ' Teken de wrijvingsgrafiek
                    Dim FSLinePlh As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    FSLinePlh.SetDatabaseDefaults()
                    Dim FSLinePlEq As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    FSLinePlEq.SetDatabaseDefaults()
                    ' FS spacing uses FsScale / 100. E.g. maxFs 2.5 gives Ceiling(0.625) + 1 = 2
                    ' labels. With FsScale 100 the axis is 4 units long, labelled 0 and 4.
                    Dim aantalhorasfstandlijnen As Double = Math.Ceiling((maxFs / 4)) + 1

                    Dim FSPoint(2) As Double
                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(GEFAnalyser.ColorWrijvingsgetal.R, ColorWrijvingsgetal.G, ColorWrijvingsgetal.B)
                    ' The FS axis lies at proY + 9, 4 units above the LF scale, and every FS
                    ' distance uses FsScale / 100.
                    FSLinePlh.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 9), 0, 0, 0)
                    FSLinePlh.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX + (((aantalhorasfstandlijnen - 1) * 4) * GEFAnalyser.FsScale / 100), proY + 9), 0, 0, 0)
                    FSLinePlh.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(FSLinePlh)

                    FSLinePlEq.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 8.75), 0, 0, 0)
                    FSLinePlEq.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(proX, proY + 9.25), 0, 0, 0)
                    FSLinePlEq.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(FSLinePlEq)

                    Dim collFS As DBObjectCollection
                    For ix = 1 To aantalhorasfstandlijnen - 1
                        ' E.g. FsScale 50 puts the ticks 2 units apart.
                        collFS = FSLinePlEq.GetOffsetCurves(ix * GEFAnalyser.FsScale * 4 / 100)
                        For Each ent3 As Autodesk.AutoCAD.DatabaseServices.Entity In collFS
                            AcDbBtrCL.AppendEntity(ent3)
                        Next

                    Next
                    For ix = 0 To Math.Ceiling(aantalhorasfstandlijnen - 1)
                        Dim SondeerTekstFS As New Autodesk.AutoCAD.DatabaseServices.DBText
                        FSPoint(0) = proX + (((4 * ix) * GEFAnalyser.FsScale / 100))
                        FSPoint(1) = proY + 9.5
                        FSPoint(2) = 0
                        ' Labels show the friction number of each tick, 4 * ix, whatever FsScale is.
                        SondeerTekst = 4 * ix
                        SondeerTekstFS.TextString = SondeerTekst
                        SondeerTekstFS.Position = New Point3d(FSPoint(0), FSPoint(1), FSPoint(2))
                        SondeerTekstFS.Height = 1.0
                        SondeerTekstFS.Color = TekenKleur
                        AcDbBtrCL.AppendEntity(SondeerTekstFS)
                    Next
                End If

                ' Bevestig assen en sterkershalevertikaaldikker
                TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(GEFAnalyser.ColorPuntDruk.R, ColorPuntDruk.G, ColorPuntDruk.B)
                ' Legends start 20 units left of the origin, at the heights of the three scales
                ' (1, 5 and 9), in text of height teksthoogte.
                Dim positionLegenda(2) As Double
                positionLegenda(0) = proX - 20
                positionLegenda(1) = proY + 1
                positionLegenda(2) = 0

                Dim objTitleLeg As New Autodesk.AutoCAD.DatabaseServices.DBText
                objTitleLeg.TextString = "Conusweerstand (MPA)"
                objTitleLeg.Position = New Point3d(positionLegenda(0), positionLegenda(1), positionLegenda(2))
                objTitleLeg.Height = GEFAnalyser.teksthoogte
                objTitleLeg.Color = TekenKleur
                AcDbBtrCL.AppendEntity(objTitleLeg)

                ' The LF and FS legends depend on the table having more than two columns, not on
                ' tekenLF or tekenFS, so they can appear without their curves.
                If GEFAnalyser.GEFWaarden.Columns.Count > 2 Then
                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(GEFAnalyser.ColorLokaleWrijving.R, ColorLokaleWrijving.G, ColorLokaleWrijving.B)
                    positionLegenda(0) = proX - 20
                    positionLegenda(1) = proY + 5
                    positionLegenda(2) = 0

                    Dim objTitleLegLF As New Autodesk.AutoCAD.DatabaseServices.DBText
                    objTitleLegLF.TextString = "Lokale wrijving (MPA)"
                    objTitleLegLF.Position = New Point3d(positionLegenda(0), positionLegenda(1), positionLegenda(2))
                    objTitleLegLF.Height = GEFAnalyser.teksthoogte
                    objTitleLegLF.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(objTitleLegLF)

                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(GEFAnalyser.ColorWrijvingsgetal.R, ColorWrijvingsgetal.G, ColorWrijvingsgetal.B)
                    positionLegenda(0) = proX - 20
                    positionLegenda(1) = proY + 9
                    positionLegenda(2) = 0

                    Dim objTitleLegFS As New Autodesk.AutoCAD.DatabaseServices.DBText
                    objTitleLegFS.TextString = "Wrijvingsgetal (%)"
                    objTitleLegFS.Position = New Point3d(positionLegenda(0), positionLegenda(1), positionLegenda(2))
                    objTitleLegFS.Height = GEFAnalyser.teksthoogte
                    objTitleLegFS.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(objTitleLegFS)

                End If

                ' Begin met equidistante lijnen te tekenen voor de nulijnen en vervolgens voor de maatverdeling
                If GEFAnalyser.DrawGrid Then
                    ' The grid has a horizontal zero line as long as the qc axis and a vertical
                    ' one from the origin down to the y taken from valLe(Aantalpts - 2).
                    Dim vertikaas(3) As Double
                    Dim horizontaas(3) As Double
                    horizontaas(0) = proX
                    horizontaas(1) = proY
                    horizontaas(2) = proX
                    ' valLe(Aantalpts - 2) is the y slot of the second-to-last row. E.g. with 50
                    ' rows it is slot 99, the y of row 48.
                    horizontaas(3) = valLe((Aantalpts) - 2)

                    vertikaas(0) = proX
                    vertikaas(1) = proY
                    vertikaas(2) = proX + Math.Round(maxQc)
                    vertikaas(3) = proY

                    ' Grid lines are drawn in grey.
                    TekenKleur = Autodesk.AutoCAD.Colors.Color.FromRgb(102, 102, 102)

                    Dim nulLijnHor As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    nulLijnHor.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(vertikaas(0), vertikaas(1)), 0, 0, 0)
                    nulLijnHor.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(vertikaas(0) + qcAsLengte, vertikaas(1)), 0, 0, 0)
                    nulLijnHor.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(nulLijnHor)

                    Dim nulLijnVert As New Autodesk.AutoCAD.DatabaseServices.Polyline
                    nulLijnVert.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(vertikaas(0), vertikaas(1)), 0, 0, 0)
                    nulLijnVert.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(vertikaas(0), valLe((Aantalpts) - 2)), 0, 0, 0)
                    nulLijnVert.Color = TekenKleur
                    AcDbBtrCL.AppendEntity(nulLijnVert)

                    Dim coll As DBObjectCollection
                    Dim offsets As Double

                    ' Vertical grid lines are spaced every 4 drawing units, independent of
                    ' QcScale, so they line up with the qc ticks only when QcScale is 1. There are
                    ' none when tekenQC is off, as qcVerdeling is then 0.
                    For ix = 1 To Math.Round(qcVerdeling - 1)
                        Dim offset As Double = -4 * ix
                        ' Each copy is appended to the block as a new entity, and the source line
                        ' stays unchanged.
                        coll = nulLijnVert.GetOffsetCurves(offset)
                        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In coll
                            AcDbBtrCL.AppendEntity(ent)
                        Next
                    Next

                    ' Horizontal copies are made every 4 units while they stay within the depth
                    ' span. A span of 13 gives copies at 4, 8 and 12.
                    offsets = 4
                    While offsets < Math.Abs(vertikaas(1) - valLe((Aantalpts) - 2))
                        coll = nulLijnHor.GetOffsetCurves(offsets)
                        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In coll
                            AcDbBtrCL.AppendEntity(ent)
                        Next
                        offsets += 4
                    End While
                End If

                Try
                    ' The block table was opened for read, so UpgradeOpen switches it to write
                    ' before the record is added.
                    AcDbBt.UpgradeOpen()
                    AcDbBt.Add(AcDbBtrCL)
                    ' Registers the record with the transaction, so it is saved on commit together
                    ' with the entities appended to it.
                    m_tr3.AddNewlyCreatedDBObject(AcDbBtrCL, True)

                    Dim blockIdCL As ObjectId = AcDbBtrCL.Id
                    If blockIdCL <> ObjectId.Null Then
                        ' The reference is inserted at pointW, the origin, with no scale or
                        ' rotation, so the drawing shows the block contents where they were
                        ' computed.
                        Using acBlkRefCL As BlockReference = New BlockReference(New Point3d(pointW(0), pointW(1), pointW(2)), blockIdCL)
                            AcDbBtr.AppendEntity(acBlkRefCL)
                            m_tr3.AddNewlyCreatedDBObject(acBlkRefCL, True)
                        End Using
                    End If
                Catch ex2 As Exception
                    MsgBox(ex2.Message)
                End Try

            End If
            ' Commits even when the block already existed, in which case nothing was changed.
            m_tr3.Commit()
        End Using
        End Using
    End Function
    ''' <summary>
    ''' Adds a group named Testgroep that gathers points whose raw description starts with PT. It
    ''' runs in a transaction without a document lock and does not check for an existing group of
    ''' that name.
    ''' </summary>
    Public Shared Function TestPTGroup() As Boolean
        Try

            Using m_tr As Autodesk.AutoCAD.DatabaseServices.Transaction = m_tm.StartTransaction
                Dim PointGroupID As ObjectId = CivilDoc.PointGroups.Add("Testgroep")
                Dim acadDBPGToUpDate As Autodesk.Civil.DatabaseServices.PointGroup = PointGroupID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim PointGroupQuery As New Autodesk.Civil.DatabaseServices.StandardPointGroupQuery
                PointGroupQuery.IncludeRawDescriptions = "PT*"
                acadDBPGToUpDate.SetQuery(PointGroupQuery)
                acadDBPGToUpDate.Update()
                m_tr.Commit()

            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
End Class
