' A Civil 3D form that picks GEF files from a folder and passes the user's drawing settings to the
' importer. The handlers store their values in shared variables declared outside this class
' (GEFFiles, GEFFolder, LP, DrawGrid, the colour, scale, layer and teken flags, Controlediepte).
' ImportGEF, MateriaalToekenning and C3D_Functions then read those variables instead of taking
' them as arguments. Load sets the defaults and fills the layer and profile-view lists, and Browse
' fills the file list. Checking files enables Import, which runs each checked file through
' ImportGEF.ImportGEFBestand and then, if chosen, creates points and draws graphs.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports ACApp = Autodesk.Civil.ApplicationServices.CivilApplication
Imports ACDLL = Autodesk.AutoCAD.ApplicationServices.Core
Imports ACDBAPP = Autodesk.AutoCAD.ApplicationServices
Imports System.IO
Imports acadap = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Runtime

''' <summary>
''' Each option control has a matching shared variable that its handler keeps up to date, so the
''' controls and those variables must stay paired when options are added or renamed.
''' </summary>
Public Class FRM_GEFAnalyser

    Private Sub FRM_GEFAnalyser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Default vorm Instellingen
        Me.Text = "Import GEF Data"
        CHK_GRID.Visible = False
        CBO_As_Lengteprofiel.Visible = False
        CHK_Puntprojectie.Visible = False
        ' Option Strict is off, so numbers assigned to Text become strings here, and assigning a
        ' TextBox's Text fires its TextChanged handler, which already sets the shared value once.
        TXT_ControleDiepte.Text = 0.1
        Controlediepte = TXT_ControleDiepte.Text
        'Defaults Instellingen Tab Puntdruk 
        CHK_PuntDrukTekenen.Checked = True
        CHK_LokaleWrijvingTekenen.Checked = True
        CHK_WrijvingsgetalTekenen.Checked = True
        ' The three graph layer boxes start on "0", matching LFLayer, QCLayer and FSLayer set to
        ' "0" at the end of Load.
        CBO_Puntdruk_Laag.Text = 0
        CBO_LokaleWrijving_Laag.Text = 0
        CBO_Wrijvingsgetal_Laag.Text = 0
        TXT_Pundruk_HSchaal.Text = 1
        TXT_LokaleWrijving_HSchaal.Text = 5
        TXT_Wrijvingsgetal_HSchaal.Text = 100
        TXT_Teksthoogte.Text = 1
        'kleuren 
        TXT_COLOR_LokaleWrijving.BackColor = Color.Blue
        TXT_COLOR_Puntdruk.BackColor = Color.Red
        TXT_COLOR_Wrijvingsgetal.BackColor = Color.Magenta
        TXT_COLOR_Text.BackColor = Color.Black

        'Opvulling combobox lagen
        CBO_LokaleWrijving_Laag.Items.Clear()
        CBO_Puntdruk_Laag.Items.Clear()
        CBO_Wrijvingsgetal_Laag.Items.Clear()

        'laden lagen
        Using m_tr As Transaction = GetCivilObjects.m_tm.StartTransaction()
            Dim acLyrTbl As LayerTable
            acLyrTbl = GetCivilObjects.m_tm.GetObject(GetCivilObjects.AcadDoc.Database.LayerTableId, OpenMode.ForRead)

            Dim acLyrTblRec As LayerTableRecord
            For Each acObjId As ObjectId In acLyrTbl
                acLyrTblRec = GetCivilObjects.m_tm.GetObject(acObjId, OpenMode.ForRead)
                CBO_LokaleWrijving_Laag.Items.Add(acLyrTblRec.Name)
                CBO_Puntdruk_Laag.Items.Add(acLyrTblRec.Name)
                CBO_Wrijvingsgetal_Laag.Items.Add(acLyrTblRec.Name)
                CBO_Text_Layer.Items.Add(acLyrTblRec.Name)
            Next
            ' ReDim Preserve sizes ColumnVoid to eight entries (0 to 7), and every entry is then
            ' overwritten with -9999, so each Load leaves the same contents.
            ReDim Preserve ColumnVoid(7)
            ColumnVoid(0) = -9999
            ColumnVoid(1) = -9999
            ColumnVoid(2) = -9999
            ColumnVoid(3) = -9999
            ColumnVoid(4) = -9999
            ColumnVoid(5) = -9999
            ColumnVoid(6) = -9999
            ColumnVoid(7) = -9999
        End Using
        'lagen laden einde

        'Laden lengteprofiel
        Dim doc As ACDBAPP.Document = ACDBAPP.Core.Application.DocumentManager.MdiActiveDocument
        ' Reading the drawing from a form event needs the document locked. The lock is released
        ' after the transaction ends.
        Dim DocLock As ACDBAPP.DocumentLock = doc.LockDocument()
        Dim civDoc As CivilDocument = ACApp.ActiveDocument

        Using m_tr As Transaction = doc.Database.TransactionManager.StartTransaction()

            'Alignments lengteprofiel
            Dim alignColId As ObjectIdCollection = civDoc.GetAlignmentIds()

            ' Every profile view of every alignment is listed as "AlignmentName/ProfileViewName".
            ' An alignment with no profile views adds nothing, and a drawing without alignments
            ' leaves the box empty.
            For Each alignId As ObjectId In alignColId
                Dim Val_Alignment As Alignment = m_tr.GetObject(alignId, OpenMode.ForRead)

                'Profielviews lengteprofiel
                Dim proViewColId As ObjectIdCollection = Val_Alignment.GetProfileViewIds()
                For Each proViewId As ObjectId In proViewColId
                    Dim Val_ProfileView As ProfileView = m_tr.GetObject(proViewId, OpenMode.ForRead)
                    CBO_As_Lengteprofiel.Items.Add(Val_Alignment.Name + "/" + Val_ProfileView.Name)
                Next
            Next
        End Using
        ' The lock is released only after the Using block has ended its transaction.
        DocLock.Dispose()
        ' The shared values are copied from the controls here because the change handlers only
        ' fire on later edits, so an import run without touching these controls still has values.
        ColorLokaleWrijving = TXT_COLOR_LokaleWrijving.BackColor
        ColorPuntDruk = TXT_COLOR_Puntdruk.BackColor
        ColorWrijvingsgetal = TXT_COLOR_Wrijvingsgetal.BackColor
        ColorText = TXT_COLOR_Text.BackColor
        LfScale = CDbl(TXT_LokaleWrijving_HSchaal.Text)
        QcScale = CDbl(TXT_Pundruk_HSchaal.Text)
        FsScale = CDbl(TXT_Wrijvingsgetal_HSchaal.Text)
        teksthoogte = CDbl(TXT_Teksthoogte.Text)
        ' These defaults match the three teken checkboxes checked above and the "0" layers shown
        ' in the combo boxes.
        tekenFS = True
        tekenLF = True
        tekenQC = True
        LFLayer = "0"
        FSLayer = "0"
        QCLayer = "0"
        TextLayer = "0"
        ' The profile option stays hidden until CHK_Civil3DPoints is checked, and Import stays
        ' disabled until ListView_GEF_ItemChecked sees a checked item.
        Chk_TekenInLengteProfiel.Visible = False
        BTN_Importeer.Enabled = False
    End Sub

    Private Sub BTN_Browse_Click(sender As Object, e As EventArgs) Handles BTN_Browse.Click

        ' Picks a folder and appends the names of its GEF files to ListView_GEF, and
        ' TXT_GEFLocatie keeps the folder for the import.
        FolderBrowserDialog1.ShowNewFolderButton = False
        Dim Type_bestand As String
        Dim DirPath As String
        Dim pos As Integer
        Dim files As String()

        Dim dlgResultaat As DialogResult
        dlgResultaat = FolderBrowserDialog1.ShowDialog()

        ' Cancelling leaves both the list and the folder text as they were.
        If dlgResultaat <> DialogResult.OK Then Exit Sub

        ListView_GEF.View = View.List
        TXT_GEFLocatie.Text = FolderBrowserDialog1.SelectedPath
        ' Directory.GetFiles returns only the files directly in the folder, not those in
        ' subfolders.
        files = Directory.GetFiles(FolderBrowserDialog1.SelectedPath)
        ListView_GEF.BeginUpdate()

        For Each DirPath In files
            ' The last three characters decide the type, for example "C:\data\CPT01.GEF" gives
            ' "GEF". Only exactly "gef" or "GEF" is accepted, so "CPT01.Gef" is skipped.
            Type_bestand = DirPath.Substring(DirPath.Length - 3, 3)
            If Type_bestand = "gef" Or Type_bestand = "GEF" Then
                ' The list shows bare file names, cut after the last "\" or "/". The folder comes back
                ' from TXT_GEFLocatie as GEFFolder at import.
                pos = DirPath.LastIndexOfAny({"\"c, "/"c})
                DirPath = DirPath.Substring(pos + 1)
                ' Names are added to what is already listed, so browsing the same folder twice
                ' lists its files twice until BTN_WisLijst clears the list.
                ListView_GEF.Items.Add(DirPath)
            End If
        Next

        ListView_GEF.EndUpdate()
        ListView_GEF.Refresh()
        ' Checkboxes are needed because the import takes checked items, not selected ones.
        ListView_GEF.CheckBoxes = True

    End Sub

    Private Sub BTN_SelectAll_Click(sender As Object, e As EventArgs) Handles BTN_SelectAll.Click
        Dim ite As Integer
        ' Each change of Checked raises ItemChecked, so the Import button follows these loops.
        For ite = 0 To ListView_GEF.Items.Count - 1
            ListView_GEF.Items(ite).Checked = True
        Next
    End Sub

    Private Sub BTN_DeselectAll_Click(sender As Object, e As EventArgs) Handles BTN_DeselectAll.Click
        Dim ite As Integer
        For ite = 0 To ListView_GEF.Items.Count - 1
            ListView_GEF.Items(ite).Checked = False

        Next
    End Sub

    Private Sub Chk_TekenInLengteProfiel_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TekenInLengteProfiel.CheckedChanged
        ' The grid option, the profile box and point projection only make sense when drawing in a
        ' profile view, so they are shown together with this option.
        If Chk_TekenInLengteProfiel.Checked = True Then
            CHK_GRID.Visible = True
            CBO_As_Lengteprofiel.Visible = True
            CHK_Puntprojectie.Visible = True
        ElseIf Chk_TekenInLengteProfiel.Checked = False Then
            CHK_GRID.Visible = False
            CBO_As_Lengteprofiel.Visible = False
            CHK_Puntprojectie.Visible = False
        End If
    End Sub

    Private Sub BTN_Close_Click(sender As Object, e As EventArgs) Handles BTN_Close.Click
        ' Hiding, rather than closing, keeps the form instance with its list and settings for the
        ' next time it is shown.
        Me.Hide()
    End Sub

    Private Sub CHK_Puntprojectie_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_Puntprojectie.CheckedChanged
        '00-11             01-11                    10-01          11-01
        If Chk_TekenInLengteProfiel.Checked = True Or CHK_Puntprojectie.Checked = True Then
            If Chk_TekenInLengteProfiel.Checked Then   '11_01
                CHK_GRID.Visible = True
            Else                                       '01_01 
                CHK_GRID.Visible = False
            End If
            CBO_As_Lengteprofiel.Visible = True
        ElseIf Chk_TekenInLengteProfiel.Checked = False And CHK_Puntprojectie.Checked = False Then
            CHK_GRID.Visible = False
            CBO_As_Lengteprofiel.Visible = False
        End If
    End Sub

    Private Sub BTN_WisLijst_Click(sender As Object, e As EventArgs) Handles BTN_WisLijst.Click
        ' Clears only the listed names, and TXT_GEFLocatie keeps the last folder.
        ListView_GEF.Items.Clear()
    End Sub
    'Import GEF‘s checked in listview
    Private Sub BTN_Importeer_Click(sender As Object, e As EventArgs) Handles BTN_Importeer.Click
        ' i and n are Short, so the loops assume fewer than 32768 list items.
        Dim i, n As Short
        Dim PuntProjectie As Boolean
        Dim result As Boolean
        n = 0
        ' The files of an earlier import are dropped, so only what is checked now is imported.
        GEFFiles = Nothing
        ' Checked names are collected in list order, one ReDim Preserve per hit. For example, with
        ' items A, B and C where A and C are checked, GEFFiles becomes {"A", "C"} and n ends at 2.
        For i = 0 To ListView_GEF.Items.Count - 1
            If ListView_GEF.Items(i).Checked = True Then
                ReDim Preserve GEFFiles(n)
                GEFFiles(n) = ListView_GEF.Items(i).Text
                n = n + 1
            End If
        Next
        ' GEFFiles is still Nothing here only when no item was checked.
        If IsNothing(GEFFiles) Then
            MsgBox("U heeft geen GEF bestanden geselecteerd voor de import")
            Exit Sub
        End If

        ' When Civil3DObtained returns False, the handler does nothing more.
        If Not GetCivilObjects.Civil3DObtained() Then

        Else
            'Einde valideren
            GEFFolder = TXT_GEFLocatie.Text

            ' An unselected combo gives Nothing as SelectedItem, which this late-bound comparison
            ' treats as equal to "".
            If Chk_TekenInLengteProfiel.Checked And CBO_As_Lengteprofiel.SelectedItem = "" Then
                MsgBox("U moet een as en lengteprofiel selecteren in combinatie met de gekozen opties.")
                Exit Sub

            End If
            Dim MaxBestand As Short
            MaxBestand = GEFFiles.Length - 1
            ' The wait cursor is reset in Finally, also on the early Exit Sub paths inside Try.
            Me.Cursor = Cursors.WaitCursor
            Try   ' Gooit fouten op
                Dim LocationOnly As Boolean
                Dim AnalyseTabelGevuld As Boolean
                Dim DatabaseExist As Boolean
                ' CHK_LocationOnly is read even while hidden, and its value is passed to
                ' ImportGEFBestand for every file.
                LocationOnly = CHK_LocationOnly.Checked
                ' The analysis table is filled and the point groups are created once, before the
                ' loop, so they exist before any file's points are made.
                If CHK_Civil3DPoints.Checked Then

                    'Aanmaak databank
                    AnalyseTabelGevuld = MateriaalToekenning.FillAnalyseTabel()
                    'pointgroup aanmaken punten
                    If LocationOnly Then
                        C3D_Functions.CreateC3DPointGroupsMaaiveld() ' hier om groups reeds aan te maken
                    Else
                        C3D_Functions.CreateC3DPointGroups() 'hier om groups reeds aan te maken

                    End If

                End If


                If Chk_TekenInLengteProfiel.Checked = True Then
                    ' LP gets the "Alignment/ProfileView" text built in FRM_GEFAnalyser_Load.
                    ' PuntProjectie stays False unless both profile options are checked.
                    LP = CBO_As_Lengteprofiel.SelectedItem
                    If CHK_Puntprojectie.Checked Then
                        PuntProjectie = True
                    End If

                End If
                ' The checks below read XCoord, YCoord, ZCoord and Aantalkolommen as they stand
                ' after this call for the current file.
                For i = 0 To MaxBestand
                    result = ImportGEF.ImportGEFBestand(GEFFiles(i), LocationOnly)
                    If result = True Then
                        ' A coordinate still 0 is missing from the file: the user gives it in
                        ' FRM_Coordinaat, which writes it back to XCoord, YCoord and ZCoord.
                        If XCoord = 0 Or YCoord = 0 Or ZCoord = 0 Then
                            ' ShowDialog blocks until the coordinate form closes, so the point and
                            ' graph steps use the values it left. The check above also fires when
                            ' only one coordinate is exactly 0.
                            Dim FRM_Coord As New FRM_Coordinaat
                            FRM_Coord.ShowDialog()
                        End If


                        If CHK_Civil3DPoints.Checked Then
                            ' A file with two columns or fewer gets no points but can still get
                            ' graphs below.
                            If Aantalkolommen > 2 Then
                                ' AnalyseTabelGevuld comes from FillAnalyseTabel, which runs once
                                ' before the loop. If it is False, the whole import stops at the
                                ' first file with more than two columns. Exit Sub inside Try still
                                ' runs Finally, so the cursor is reset.
                                If AnalyseTabelGevuld Then
                                    ' FillSWTable runs again for each qualifying file, and a False
                                    ' result stops the remaining files too.
                                    DatabaseExist = MateriaalToekenning.FillSWTable()
                                Else
                                    MsgBox("De toepassing kan niet verder gaan omdat de vergelijkingstabel niet goed werd geladen")
                                    Exit Sub
                                End If
                                If DatabaseExist Then
                                    ' Location-only mode passes the file name, and full mode
                                    ' passes the point projection choice instead.
                                    If LocationOnly Then
                                        C3D_Functions.CreateC3DLocation(GEFFiles(i))
                                    Else
                                        C3D_Functions.CreateC3DPoints(PuntProjectie)
                                    End If
                                Else
                                    MsgBox("De geselecteerde GEF bestanden bevatten te weinig informatie voor het bepalen van de grondsoort. De applicatie wordt afgesloten")

                                    Exit Sub
                                End If

                            End If
                            ' This check sits inside the Civil 3D points check, so graphs are
                            ' drawn only when points are also requested.
                            ' CHK_Civil3DPoints_CheckedChanged hides the option otherwise.
                            If Chk_TekenInLengteProfiel.Checked Then
                                ' DrawGrid is set again for every file from the same checkbox, so
                                ' it is identical for the whole run.
                                If CHK_GRID.Checked = True Then
                                    DrawGrid = True
                                Else
                                    DrawGrid = False
                                End If
                                C3D_Functions.TekenGrafieken(GEFFiles(i))
                            End If
                        End If
                    Else
                        ' A failed file is reported and the loop carries on with the next one.
                        MsgBox("De import van het gef bestand is niet gelukt!")
                    End If
                Next
            Catch ex As System.Exception
                MsgBox(ex.Message)
            Finally
                Me.Cursor = Cursors.Default
            End Try


        End If
    End Sub

    Private Sub TXT_COLOR_Puntdruk_MouseClick(sender As Object, e As MouseEventArgs) Handles TXT_COLOR_Puntdruk.MouseClick
        Dim dlgResultaat As DialogResult
        ' Each colour box shows its colour as its BackColor, and the box and its shared colour are
        ' updated together only on OK. This box reacts to MouseClick, while the others react to
        ' Click.
        dlgResultaat = ColorDialog1.ShowDialog()

        If dlgResultaat <> DialogResult.OK Then Exit Sub
        TXT_COLOR_Puntdruk.BackColor = ColorDialog1.Color
        ColorPuntDruk = ColorDialog1.Color

    End Sub


    Private Sub TXT_COLOR_LokaleWrijving_Click(sender As Object, e As EventArgs) Handles TXT_COLOR_LokaleWrijving.Click
        Dim dlgResultaat As DialogResult
        dlgResultaat = ColorDialog1.ShowDialog()
        If dlgResultaat <> DialogResult.OK Then Exit Sub
        TXT_COLOR_LokaleWrijving.BackColor = ColorDialog1.Color
        ColorLokaleWrijving = ColorDialog1.Color
    End Sub


    Private Sub TXT_COLOR_Wrijvingsgetal_Click(sender As Object, e As EventArgs) Handles TXT_COLOR_Wrijvingsgetal.Click
        Dim dlgResultaat As DialogResult
        dlgResultaat = ColorDialog1.ShowDialog()
        If dlgResultaat <> DialogResult.OK Then Exit Sub
        TXT_COLOR_Wrijvingsgetal.BackColor = ColorDialog1.Color
        ColorWrijvingsgetal = ColorDialog1.Color

    End Sub

    Private Sub TXT_COLOR_Text_Click(sender As Object, e As EventArgs) Handles TXT_COLOR_Text.Click
        Dim dlgResultaat As DialogResult
        dlgResultaat = ColorDialog1.ShowDialog()
        If dlgResultaat <> DialogResult.OK Then Exit Sub
        TXT_COLOR_Text.BackColor = ColorDialog1.Color
        ColorText = ColorDialog1.Color
    End Sub

    Private Sub TXT_LokaleWrijving_HSchaal_TextChanged(sender As Object, e As EventArgs) Handles TXT_LokaleWrijving_HSchaal.TextChanged
        ' Text that is not numeric is ignored, so the last valid value stays. For example,
        ' emptying a box that held 5 leaves LfScale at 5. CDbl and IsNumeric follow the current
        ' culture's decimal separator.
        If IsNumeric(TXT_LokaleWrijving_HSchaal.Text) Then
            LfScale = CDbl(TXT_LokaleWrijving_HSchaal.Text)
        End If
    End Sub

    Private Sub TXT_Pundruk_HSchaal_TextChanged(sender As Object, e As EventArgs) Handles TXT_Pundruk_HSchaal.TextChanged
        If IsNumeric(TXT_Pundruk_HSchaal.Text) Then
            QcScale = CDbl(TXT_Pundruk_HSchaal.Text)
        End If
    End Sub

    Private Sub TXT_Wrijvingsgetal_HSchaal_TextChanged(sender As Object, e As EventArgs) Handles TXT_Wrijvingsgetal_HSchaal.TextChanged
        If IsNumeric(TXT_Wrijvingsgetal_HSchaal.Text) Then
            FsScale = CDbl(TXT_Wrijvingsgetal_HSchaal.Text)
        End If
    End Sub

    Private Sub TXT_Teksthoogte_TextChanged(sender As Object, e As EventArgs) Handles TXT_Teksthoogte.TextChanged
        If IsNumeric(TXT_Teksthoogte.Text) Then
            teksthoogte = CDbl(TXT_Teksthoogte.Text)
        End If
    End Sub

    Private Sub CHK_LokaleWrijvingTekenen_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_LokaleWrijvingTekenen.CheckedChanged
        ' Each teken flag mirrors its checkbox and tells the graph drawing whether to include that
        ' series.
        If CHK_LokaleWrijvingTekenen.Checked = True Then
            tekenLF = True
        Else
            tekenLF = False
        End If
    End Sub

    Private Sub CHK_PuntDrukTekenen_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_PuntDrukTekenen.CheckedChanged
        If CHK_PuntDrukTekenen.Checked = True Then
            tekenQC = True
        Else
            tekenQC = False

        End If
    End Sub

    Private Sub CHK_WrijvingsgetalTekenen_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_WrijvingsgetalTekenen.CheckedChanged
        If CHK_WrijvingsgetalTekenen.Checked = True Then
            tekenFS = True
        Else
            tekenFS = False
        End If
    End Sub

    Private Sub CBO_LokaleWrijving_Laag_SelectedValueChanged(sender As Object, e As EventArgs) Handles CBO_LokaleWrijving_Laag.SelectedValueChanged
        ' The chosen layer name is stored as text for the graph drawing, and the default "0"
        ' applies until a layer is picked.
        LFLayer = CStr(CBO_LokaleWrijving_Laag.SelectedItem)
    End Sub

    Private Sub CBO_Puntdruk_Laag_SelectedValueChanged(sender As Object, e As EventArgs) Handles CBO_Puntdruk_Laag.SelectedValueChanged
        QCLayer = CStr(CBO_Puntdruk_Laag.SelectedItem)

    End Sub

    Private Sub CBO_Wrijvingsgetal_Laag_SelectedValueChanged(sender As Object, e As EventArgs) Handles CBO_Wrijvingsgetal_Laag.SelectedValueChanged
        FSLayer = CStr(CBO_Wrijvingsgetal_Laag.SelectedItem)
    End Sub

    Private Sub CBO_Text_Layer_SelectedValueChanged(sender As Object, e As EventArgs) Handles CBO_Text_Layer.SelectedValueChanged
        TextLayer = CStr(CBO_Text_Layer.SelectedItem)
    End Sub

    Private Sub BTN_EditConfigfile_Click(sender As Object, e As EventArgs) Handles BTN_EditConfigfile.Click
        ' Notepad runs as a separate process, and this call returns without waiting for it to
        ' close. The path is quoted so that spaces and backslashes in it reach Notepad intact.
        Process.Start("notepad.exe", """" & ConfigFile & """")


    End Sub

    Private Sub TXT_ControleDiepte_TextChanged(sender As Object, e As EventArgs) Handles TXT_ControleDiepte.TextChanged
        ' Controlediepte keeps its last numeric value while the text is not a number, starting
        ' from the 0.1 set in Load.
        If IsNumeric(TXT_ControleDiepte.Text) Then
            Controlediepte = CDbl(TXT_ControleDiepte.Text)
        End If
    End Sub

    Private Sub CHK_Civil3DPoints_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_Civil3DPoints.CheckedChanged
        'Visibility controls op Import tab indien GEF Import in Civil3dpoints geselecteerd is
        CHK_LocationOnly.Visible = CHK_Civil3DPoints.Checked
        Chk_TekenInLengteProfiel.Visible = CHK_Civil3DPoints.Checked
        CHK_GRID.Visible = Chk_TekenInLengteProfiel.Checked And Chk_TekenInLengteProfiel.Visible
        CBO_As_Lengteprofiel.Visible = Chk_TekenInLengteProfiel.Checked And Chk_TekenInLengteProfiel.Visible
        CHK_Puntprojectie.Visible = Chk_TekenInLengteProfiel.Checked And Chk_TekenInLengteProfiel.Visible
    End Sub

    Private Sub ListView_GEF_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_GEF.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Here BTN_Importeer.enable is set, to enable the importButton if ListView_GEF items are checked 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListView_GEF_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles ListView_GEF.ItemChecked
        ' ItemChecked fires after the change, so the count already includes it, and unchecking the
        ' last item disables Import.
        BTN_Importeer.Enabled = ListView_GEF.CheckedItems.Count > 0
    End Sub
End Class
