<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_GEFAnalyser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TAB_GEF = New System.Windows.Forms.TabControl()
        Me.TabGEFImport = New System.Windows.Forms.TabPage()
        Me.BTN_EditConfigfile = New System.Windows.Forms.Button()
        Me.BTN_WisLijst = New System.Windows.Forms.Button()
        Me.GRP_LengteprofielOpties = New System.Windows.Forms.GroupBox()
        Me.CHK_LocationOnly = New System.Windows.Forms.CheckBox()
        Me.CHK_Civil3DPoints = New System.Windows.Forms.CheckBox()
        Me.TXT_ControleDiepte = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CHK_GRID = New System.Windows.Forms.CheckBox()
        Me.Chk_TekenInLengteProfiel = New System.Windows.Forms.CheckBox()
        Me.CHK_Puntprojectie = New System.Windows.Forms.CheckBox()
        Me.CBO_As_Lengteprofiel = New System.Windows.Forms.ComboBox()
        Me.BTN_Close = New System.Windows.Forms.Button()
        Me.BTN_DeselectAll = New System.Windows.Forms.Button()
        Me.BTN_SelectAll = New System.Windows.Forms.Button()
        Me.ListView_GEF = New System.Windows.Forms.ListView()
        Me.LBL_GEFLijst = New System.Windows.Forms.Label()
        Me.BTN_Importeer = New System.Windows.Forms.Button()
        Me.BTN_Browse = New System.Windows.Forms.Button()
        Me.LBL_Browse = New System.Windows.Forms.Label()
        Me.TXT_GEFLocatie = New System.Windows.Forms.TextBox()
        Me.TabInstellingen = New System.Windows.Forms.TabPage()
        Me.GRP_LokaleWrijving = New System.Windows.Forms.GroupBox()
        Me.TXT_COLOR_LokaleWrijving = New System.Windows.Forms.TextBox()
        Me.CBO_LokaleWrijving_Laag = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TXT_LokaleWrijving_HSchaal = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CHK_LokaleWrijvingTekenen = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GRP_Teksten = New System.Windows.Forms.GroupBox()
        Me.TXT_COLOR_Text = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CBO_Text_Layer = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TXT_Teksthoogte = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GRP_Wrijvingsgetal = New System.Windows.Forms.GroupBox()
        Me.TXT_COLOR_Wrijvingsgetal = New System.Windows.Forms.TextBox()
        Me.CBO_Wrijvingsgetal_Laag = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TXT_Wrijvingsgetal_HSchaal = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CHK_WrijvingsgetalTekenen = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GRP_Puntdruk = New System.Windows.Forms.GroupBox()
        Me.TXT_COLOR_Puntdruk = New System.Windows.Forms.TextBox()
        Me.CBO_Puntdruk_Laag = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TXT_Pundruk_HSchaal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CHK_PuntDrukTekenen = New System.Windows.Forms.CheckBox()
        Me.LBL_Laag_Puntdruk = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.TAB_GEF.SuspendLayout()
        Me.TabGEFImport.SuspendLayout()
        Me.GRP_LengteprofielOpties.SuspendLayout()
        Me.TabInstellingen.SuspendLayout()
        Me.GRP_LokaleWrijving.SuspendLayout()
        Me.GRP_Teksten.SuspendLayout()
        Me.GRP_Wrijvingsgetal.SuspendLayout()
        Me.GRP_Puntdruk.SuspendLayout()
        Me.SuspendLayout()
        '
        'TAB_GEF
        '
        Me.TAB_GEF.Controls.Add(Me.TabGEFImport)
        Me.TAB_GEF.Controls.Add(Me.TabInstellingen)
        Me.TAB_GEF.Location = New System.Drawing.Point(12, 12)
        Me.TAB_GEF.Name = "TAB_GEF"
        Me.TAB_GEF.SelectedIndex = 0
        Me.TAB_GEF.Size = New System.Drawing.Size(545, 616)
        Me.TAB_GEF.TabIndex = 0
        '
        'TabGEFImport
        '
        Me.TabGEFImport.Controls.Add(Me.BTN_EditConfigfile)
        Me.TabGEFImport.Controls.Add(Me.BTN_WisLijst)
        Me.TabGEFImport.Controls.Add(Me.GRP_LengteprofielOpties)
        Me.TabGEFImport.Controls.Add(Me.BTN_Close)
        Me.TabGEFImport.Controls.Add(Me.BTN_DeselectAll)
        Me.TabGEFImport.Controls.Add(Me.BTN_SelectAll)
        Me.TabGEFImport.Controls.Add(Me.ListView_GEF)
        Me.TabGEFImport.Controls.Add(Me.LBL_GEFLijst)
        Me.TabGEFImport.Controls.Add(Me.BTN_Importeer)
        Me.TabGEFImport.Controls.Add(Me.BTN_Browse)
        Me.TabGEFImport.Controls.Add(Me.LBL_Browse)
        Me.TabGEFImport.Controls.Add(Me.TXT_GEFLocatie)
        Me.TabGEFImport.Location = New System.Drawing.Point(4, 22)
        Me.TabGEFImport.Name = "TabGEFImport"
        Me.TabGEFImport.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGEFImport.Size = New System.Drawing.Size(537, 590)
        Me.TabGEFImport.TabIndex = 0
        Me.TabGEFImport.Text = "GEF Import"
        Me.TabGEFImport.UseVisualStyleBackColor = True
        '
        'BTN_EditConfigfile
        '
        Me.BTN_EditConfigfile.Location = New System.Drawing.Point(15, 559)
        Me.BTN_EditConfigfile.Name = "BTN_EditConfigfile"
        Me.BTN_EditConfigfile.Size = New System.Drawing.Size(119, 23)
        Me.BTN_EditConfigfile.TabIndex = 15
        Me.BTN_EditConfigfile.Text = "Edit Config File"
        Me.BTN_EditConfigfile.UseVisualStyleBackColor = True
        '
        'BTN_WisLijst
        '
        Me.BTN_WisLijst.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.BTN_WisLijst.Location = New System.Drawing.Point(289, 316)
        Me.BTN_WisLijst.Name = "BTN_WisLijst"
        Me.BTN_WisLijst.Size = New System.Drawing.Size(140, 23)
        Me.BTN_WisLijst.TabIndex = 14
        Me.BTN_WisLijst.Text = "Wis Lijst"
        Me.BTN_WisLijst.UseVisualStyleBackColor = True
        '
        'GRP_LengteprofielOpties
        '
        Me.GRP_LengteprofielOpties.Controls.Add(Me.CHK_LocationOnly)
        Me.GRP_LengteprofielOpties.Controls.Add(Me.CHK_Civil3DPoints)
        Me.GRP_LengteprofielOpties.Controls.Add(Me.TXT_ControleDiepte)
        Me.GRP_LengteprofielOpties.Controls.Add(Me.Label12)
        Me.GRP_LengteprofielOpties.Controls.Add(Me.CHK_GRID)
        Me.GRP_LengteprofielOpties.Controls.Add(Me.Chk_TekenInLengteProfiel)
        Me.GRP_LengteprofielOpties.Controls.Add(Me.CHK_Puntprojectie)
        Me.GRP_LengteprofielOpties.Controls.Add(Me.CBO_As_Lengteprofiel)
        Me.GRP_LengteprofielOpties.Location = New System.Drawing.Point(15, 353)
        Me.GRP_LengteprofielOpties.Name = "GRP_LengteprofielOpties"
        Me.GRP_LengteprofielOpties.Size = New System.Drawing.Size(504, 200)
        Me.GRP_LengteprofielOpties.TabIndex = 13
        Me.GRP_LengteprofielOpties.TabStop = False
        Me.GRP_LengteprofielOpties.Text = "Opties"
        '
        'CHK_LocationOnly
        '
        Me.CHK_LocationOnly.AutoSize = True
        Me.CHK_LocationOnly.Location = New System.Drawing.Point(170, 27)
        Me.CHK_LocationOnly.Name = "CHK_LocationOnly"
        Me.CHK_LocationOnly.Size = New System.Drawing.Size(148, 17)
        Me.CHK_LocationOnly.TabIndex = 17
        Me.CHK_LocationOnly.Text = "Importeer enkel de locatie"
        Me.CHK_LocationOnly.UseVisualStyleBackColor = True
        Me.CHK_LocationOnly.Visible = False
        '
        'CHK_Civil3DPoints
        '
        Me.CHK_Civil3DPoints.AutoSize = True
        Me.CHK_Civil3DPoints.Location = New System.Drawing.Point(12, 27)
        Me.CHK_Civil3DPoints.Name = "CHK_Civil3DPoints"
        Me.CHK_Civil3DPoints.Size = New System.Drawing.Size(152, 17)
        Me.CHK_Civil3DPoints.TabIndex = 16
        Me.CHK_Civil3DPoints.Text = "Civil 3D Punten aanmaken"
        Me.CHK_Civil3DPoints.UseVisualStyleBackColor = True
        '
        'TXT_ControleDiepte
        '
        Me.TXT_ControleDiepte.Location = New System.Drawing.Point(98, 55)
        Me.TXT_ControleDiepte.Name = "TXT_ControleDiepte"
        Me.TXT_ControleDiepte.Size = New System.Drawing.Size(127, 20)
        Me.TXT_ControleDiepte.TabIndex = 15
        Me.TXT_ControleDiepte.Text = "0.2"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 58)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "ControleDiepte"
        '
        'CHK_GRID
        '
        Me.CHK_GRID.AutoSize = True
        Me.CHK_GRID.Location = New System.Drawing.Point(39, 112)
        Me.CHK_GRID.Name = "CHK_GRID"
        Me.CHK_GRID.Size = New System.Drawing.Size(99, 17)
        Me.CHK_GRID.TabIndex = 13
        Me.CHK_GRID.Text = "Tekenen GRID"
        Me.CHK_GRID.UseVisualStyleBackColor = True
        '
        'Chk_TekenInLengteProfiel
        '
        Me.Chk_TekenInLengteProfiel.AutoSize = True
        Me.Chk_TekenInLengteProfiel.Location = New System.Drawing.Point(12, 89)
        Me.Chk_TekenInLengteProfiel.Name = "Chk_TekenInLengteProfiel"
        Me.Chk_TekenInLengteProfiel.Size = New System.Drawing.Size(213, 17)
        Me.Chk_TekenInLengteProfiel.TabIndex = 10
        Me.Chk_TekenInLengteProfiel.Text = "Uittekenen boorprofielen in lengteprofiel"
        Me.Chk_TekenInLengteProfiel.UseVisualStyleBackColor = True
        '
        'CHK_Puntprojectie
        '
        Me.CHK_Puntprojectie.AutoSize = True
        Me.CHK_Puntprojectie.Location = New System.Drawing.Point(12, 165)
        Me.CHK_Puntprojectie.Name = "CHK_Puntprojectie"
        Me.CHK_Puntprojectie.Size = New System.Drawing.Size(187, 17)
        Me.CHK_Puntprojectie.TabIndex = 12
        Me.CHK_Puntprojectie.Text = "Punten projecteren in lengteprofiel"
        Me.CHK_Puntprojectie.UseVisualStyleBackColor = True
        '
        'CBO_As_Lengteprofiel
        '
        Me.CBO_As_Lengteprofiel.FormattingEnabled = True
        Me.CBO_As_Lengteprofiel.Location = New System.Drawing.Point(12, 135)
        Me.CBO_As_Lengteprofiel.Name = "CBO_As_Lengteprofiel"
        Me.CBO_As_Lengteprofiel.Size = New System.Drawing.Size(377, 21)
        Me.CBO_As_Lengteprofiel.TabIndex = 9
        '
        'BTN_Close
        '
        Me.BTN_Close.Location = New System.Drawing.Point(431, 559)
        Me.BTN_Close.Name = "BTN_Close"
        Me.BTN_Close.Size = New System.Drawing.Size(88, 23)
        Me.BTN_Close.TabIndex = 11
        Me.BTN_Close.Text = "Afsluiten"
        Me.BTN_Close.UseVisualStyleBackColor = True
        '
        'BTN_DeselectAll
        '
        Me.BTN_DeselectAll.Location = New System.Drawing.Point(143, 316)
        Me.BTN_DeselectAll.Name = "BTN_DeselectAll"
        Me.BTN_DeselectAll.Size = New System.Drawing.Size(140, 23)
        Me.BTN_DeselectAll.TabIndex = 8
        Me.BTN_DeselectAll.Text = "Alles deselecteren"
        Me.BTN_DeselectAll.UseVisualStyleBackColor = True
        '
        'BTN_SelectAll
        '
        Me.BTN_SelectAll.Location = New System.Drawing.Point(15, 316)
        Me.BTN_SelectAll.Name = "BTN_SelectAll"
        Me.BTN_SelectAll.Size = New System.Drawing.Size(122, 23)
        Me.BTN_SelectAll.TabIndex = 7
        Me.BTN_SelectAll.Text = "Selecteer Alles"
        Me.BTN_SelectAll.UseVisualStyleBackColor = True
        '
        'ListView_GEF
        '
        Me.ListView_GEF.CheckBoxes = True
        Me.ListView_GEF.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ListView_GEF.Location = New System.Drawing.Point(15, 75)
        Me.ListView_GEF.Name = "ListView_GEF"
        Me.ListView_GEF.Size = New System.Drawing.Size(504, 235)
        Me.ListView_GEF.TabIndex = 6
        Me.ListView_GEF.UseCompatibleStateImageBehavior = False
        '
        'LBL_GEFLijst
        '
        Me.LBL_GEFLijst.AutoSize = True
        Me.LBL_GEFLijst.Location = New System.Drawing.Point(13, 59)
        Me.LBL_GEFLijst.Name = "LBL_GEFLijst"
        Me.LBL_GEFLijst.Size = New System.Drawing.Size(127, 13)
        Me.LBL_GEFLijst.TabIndex = 5
        Me.LBL_GEFLijst.Text = "GEF bestanden in Folder:"
        '
        'BTN_Importeer
        '
        Me.BTN_Importeer.Location = New System.Drawing.Point(337, 559)
        Me.BTN_Importeer.Name = "BTN_Importeer"
        Me.BTN_Importeer.Size = New System.Drawing.Size(88, 23)
        Me.BTN_Importeer.TabIndex = 4
        Me.BTN_Importeer.Text = "Importeer"
        Me.BTN_Importeer.UseVisualStyleBackColor = True
        '
        'BTN_Browse
        '
        Me.BTN_Browse.Location = New System.Drawing.Point(486, 26)
        Me.BTN_Browse.Name = "BTN_Browse"
        Me.BTN_Browse.Size = New System.Drawing.Size(33, 23)
        Me.BTN_Browse.TabIndex = 2
        Me.BTN_Browse.Text = "..."
        Me.BTN_Browse.UseVisualStyleBackColor = True
        '
        'LBL_Browse
        '
        Me.LBL_Browse.AutoSize = True
        Me.LBL_Browse.Location = New System.Drawing.Point(13, 9)
        Me.LBL_Browse.Name = "LBL_Browse"
        Me.LBL_Browse.Size = New System.Drawing.Size(287, 13)
        Me.LBL_Browse.TabIndex = 1
        Me.LBL_Browse.Text = "Selecteer de Map waarin de GEF bestanden zijn opgeslaan"
        '
        'TXT_GEFLocatie
        '
        Me.TXT_GEFLocatie.Location = New System.Drawing.Point(15, 28)
        Me.TXT_GEFLocatie.Name = "TXT_GEFLocatie"
        Me.TXT_GEFLocatie.Size = New System.Drawing.Size(465, 20)
        Me.TXT_GEFLocatie.TabIndex = 0
        Me.TXT_GEFLocatie.Tag = ""
        '
        'TabInstellingen
        '
        Me.TabInstellingen.Controls.Add(Me.GRP_LokaleWrijving)
        Me.TabInstellingen.Controls.Add(Me.GRP_Teksten)
        Me.TabInstellingen.Controls.Add(Me.GRP_Wrijvingsgetal)
        Me.TabInstellingen.Controls.Add(Me.GRP_Puntdruk)
        Me.TabInstellingen.Location = New System.Drawing.Point(4, 22)
        Me.TabInstellingen.Name = "TabInstellingen"
        Me.TabInstellingen.Padding = New System.Windows.Forms.Padding(3)
        Me.TabInstellingen.Size = New System.Drawing.Size(537, 590)
        Me.TabInstellingen.TabIndex = 1
        Me.TabInstellingen.Text = "Instellingen"
        Me.TabInstellingen.UseVisualStyleBackColor = True
        '
        'GRP_LokaleWrijving
        '
        Me.GRP_LokaleWrijving.Controls.Add(Me.TXT_COLOR_LokaleWrijving)
        Me.GRP_LokaleWrijving.Controls.Add(Me.CBO_LokaleWrijving_Laag)
        Me.GRP_LokaleWrijving.Controls.Add(Me.Label8)
        Me.GRP_LokaleWrijving.Controls.Add(Me.TXT_LokaleWrijving_HSchaal)
        Me.GRP_LokaleWrijving.Controls.Add(Me.Label6)
        Me.GRP_LokaleWrijving.Controls.Add(Me.CHK_LokaleWrijvingTekenen)
        Me.GRP_LokaleWrijving.Controls.Add(Me.Label7)
        Me.GRP_LokaleWrijving.Location = New System.Drawing.Point(6, 131)
        Me.GRP_LokaleWrijving.Name = "GRP_LokaleWrijving"
        Me.GRP_LokaleWrijving.Size = New System.Drawing.Size(521, 119)
        Me.GRP_LokaleWrijving.TabIndex = 9
        Me.GRP_LokaleWrijving.TabStop = False
        Me.GRP_LokaleWrijving.Text = "Lokale Wrijving (MPA)"
        '
        'TXT_COLOR_LokaleWrijving
        '
        Me.TXT_COLOR_LokaleWrijving.Location = New System.Drawing.Point(172, 90)
        Me.TXT_COLOR_LokaleWrijving.Name = "TXT_COLOR_LokaleWrijving"
        Me.TXT_COLOR_LokaleWrijving.Size = New System.Drawing.Size(135, 20)
        Me.TXT_COLOR_LokaleWrijving.TabIndex = 11
        '
        'CBO_LokaleWrijving_Laag
        '
        Me.CBO_LokaleWrijving_Laag.AllowDrop = True
        Me.CBO_LokaleWrijving_Laag.FormattingEnabled = True
        Me.CBO_LokaleWrijving_Laag.Location = New System.Drawing.Point(172, 63)
        Me.CBO_LokaleWrijving_Laag.Name = "CBO_LokaleWrijving_Laag"
        Me.CBO_LokaleWrijving_Laag.Size = New System.Drawing.Size(135, 21)
        Me.CBO_LokaleWrijving_Laag.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Laagnaam:"
        '
        'TXT_LokaleWrijving_HSchaal
        '
        Me.TXT_LokaleWrijving_HSchaal.AcceptsReturn = True
        Me.TXT_LokaleWrijving_HSchaal.Location = New System.Drawing.Point(172, 37)
        Me.TXT_LokaleWrijving_HSchaal.Name = "TXT_LokaleWrijving_HSchaal"
        Me.TXT_LokaleWrijving_HSchaal.Size = New System.Drawing.Size(135, 20)
        Me.TXT_LokaleWrijving_HSchaal.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(152, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Horizontale verschalingsfactor:"
        '
        'CHK_LokaleWrijvingTekenen
        '
        Me.CHK_LokaleWrijvingTekenen.AutoSize = True
        Me.CHK_LokaleWrijvingTekenen.Location = New System.Drawing.Point(9, 19)
        Me.CHK_LokaleWrijvingTekenen.Name = "CHK_LokaleWrijvingTekenen"
        Me.CHK_LokaleWrijvingTekenen.Size = New System.Drawing.Size(69, 17)
        Me.CHK_LokaleWrijvingTekenen.TabIndex = 5
        Me.CHK_LokaleWrijvingTekenen.Text = "Tekenen"
        Me.CHK_LokaleWrijvingTekenen.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 93)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Kleur"
        '
        'GRP_Teksten
        '
        Me.GRP_Teksten.Controls.Add(Me.TXT_COLOR_Text)
        Me.GRP_Teksten.Controls.Add(Me.Label10)
        Me.GRP_Teksten.Controls.Add(Me.CBO_Text_Layer)
        Me.GRP_Teksten.Controls.Add(Me.Label11)
        Me.GRP_Teksten.Controls.Add(Me.TXT_Teksthoogte)
        Me.GRP_Teksten.Controls.Add(Me.Label4)
        Me.GRP_Teksten.Location = New System.Drawing.Point(6, 381)
        Me.GRP_Teksten.Name = "GRP_Teksten"
        Me.GRP_Teksten.Size = New System.Drawing.Size(521, 119)
        Me.GRP_Teksten.TabIndex = 10
        Me.GRP_Teksten.TabStop = False
        Me.GRP_Teksten.Text = "Tekstuele informatie"
        '
        'TXT_COLOR_Text
        '
        Me.TXT_COLOR_Text.Location = New System.Drawing.Point(172, 82)
        Me.TXT_COLOR_Text.Name = "TXT_COLOR_Text"
        Me.TXT_COLOR_Text.Size = New System.Drawing.Size(135, 20)
        Me.TXT_COLOR_Text.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 58)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Laagnaam:"
        '
        'CBO_Text_Layer
        '
        Me.CBO_Text_Layer.FormattingEnabled = True
        Me.CBO_Text_Layer.Location = New System.Drawing.Point(172, 55)
        Me.CBO_Text_Layer.Name = "CBO_Text_Layer"
        Me.CBO_Text_Layer.Size = New System.Drawing.Size(135, 21)
        Me.CBO_Text_Layer.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(9, 85)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 13)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "Kleur"
        '
        'TXT_Teksthoogte
        '
        Me.TXT_Teksthoogte.Location = New System.Drawing.Point(172, 29)
        Me.TXT_Teksthoogte.Name = "TXT_Teksthoogte"
        Me.TXT_Teksthoogte.Size = New System.Drawing.Size(135, 20)
        Me.TXT_Teksthoogte.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(142, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Teksthoogte (Drawing Units)"
        '
        'GRP_Wrijvingsgetal
        '
        Me.GRP_Wrijvingsgetal.Controls.Add(Me.TXT_COLOR_Wrijvingsgetal)
        Me.GRP_Wrijvingsgetal.Controls.Add(Me.CBO_Wrijvingsgetal_Laag)
        Me.GRP_Wrijvingsgetal.Controls.Add(Me.Label9)
        Me.GRP_Wrijvingsgetal.Controls.Add(Me.TXT_Wrijvingsgetal_HSchaal)
        Me.GRP_Wrijvingsgetal.Controls.Add(Me.Label2)
        Me.GRP_Wrijvingsgetal.Controls.Add(Me.CHK_WrijvingsgetalTekenen)
        Me.GRP_Wrijvingsgetal.Controls.Add(Me.Label3)
        Me.GRP_Wrijvingsgetal.Location = New System.Drawing.Point(6, 256)
        Me.GRP_Wrijvingsgetal.Name = "GRP_Wrijvingsgetal"
        Me.GRP_Wrijvingsgetal.Size = New System.Drawing.Size(521, 119)
        Me.GRP_Wrijvingsgetal.TabIndex = 9
        Me.GRP_Wrijvingsgetal.TabStop = False
        Me.GRP_Wrijvingsgetal.Text = "Wrijvingsgetal (%)"
        '
        'TXT_COLOR_Wrijvingsgetal
        '
        Me.TXT_COLOR_Wrijvingsgetal.Location = New System.Drawing.Point(172, 92)
        Me.TXT_COLOR_Wrijvingsgetal.Name = "TXT_COLOR_Wrijvingsgetal"
        Me.TXT_COLOR_Wrijvingsgetal.Size = New System.Drawing.Size(135, 20)
        Me.TXT_COLOR_Wrijvingsgetal.TabIndex = 12
        '
        'CBO_Wrijvingsgetal_Laag
        '
        Me.CBO_Wrijvingsgetal_Laag.FormattingEnabled = True
        Me.CBO_Wrijvingsgetal_Laag.Location = New System.Drawing.Point(172, 64)
        Me.CBO_Wrijvingsgetal_Laag.Name = "CBO_Wrijvingsgetal_Laag"
        Me.CBO_Wrijvingsgetal_Laag.Size = New System.Drawing.Size(135, 21)
        Me.CBO_Wrijvingsgetal_Laag.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Laagnaam:"
        '
        'TXT_Wrijvingsgetal_HSchaal
        '
        Me.TXT_Wrijvingsgetal_HSchaal.Location = New System.Drawing.Point(172, 37)
        Me.TXT_Wrijvingsgetal_HSchaal.Name = "TXT_Wrijvingsgetal_HSchaal"
        Me.TXT_Wrijvingsgetal_HSchaal.Size = New System.Drawing.Size(135, 20)
        Me.TXT_Wrijvingsgetal_HSchaal.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Horizontale verschalingsfactor:"
        '
        'CHK_WrijvingsgetalTekenen
        '
        Me.CHK_WrijvingsgetalTekenen.AutoSize = True
        Me.CHK_WrijvingsgetalTekenen.Location = New System.Drawing.Point(9, 19)
        Me.CHK_WrijvingsgetalTekenen.Name = "CHK_WrijvingsgetalTekenen"
        Me.CHK_WrijvingsgetalTekenen.Size = New System.Drawing.Size(69, 17)
        Me.CHK_WrijvingsgetalTekenen.TabIndex = 5
        Me.CHK_WrijvingsgetalTekenen.Text = "Tekenen"
        Me.CHK_WrijvingsgetalTekenen.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 95)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Kleur"
        '
        'GRP_Puntdruk
        '
        Me.GRP_Puntdruk.Controls.Add(Me.TXT_COLOR_Puntdruk)
        Me.GRP_Puntdruk.Controls.Add(Me.CBO_Puntdruk_Laag)
        Me.GRP_Puntdruk.Controls.Add(Me.Label5)
        Me.GRP_Puntdruk.Controls.Add(Me.TXT_Pundruk_HSchaal)
        Me.GRP_Puntdruk.Controls.Add(Me.Label1)
        Me.GRP_Puntdruk.Controls.Add(Me.CHK_PuntDrukTekenen)
        Me.GRP_Puntdruk.Controls.Add(Me.LBL_Laag_Puntdruk)
        Me.GRP_Puntdruk.Location = New System.Drawing.Point(6, 6)
        Me.GRP_Puntdruk.Name = "GRP_Puntdruk"
        Me.GRP_Puntdruk.Size = New System.Drawing.Size(521, 119)
        Me.GRP_Puntdruk.TabIndex = 8
        Me.GRP_Puntdruk.TabStop = False
        Me.GRP_Puntdruk.Text = "Puntdruk (MPA)"
        '
        'TXT_COLOR_Puntdruk
        '
        Me.TXT_COLOR_Puntdruk.Location = New System.Drawing.Point(172, 92)
        Me.TXT_COLOR_Puntdruk.Name = "TXT_COLOR_Puntdruk"
        Me.TXT_COLOR_Puntdruk.Size = New System.Drawing.Size(135, 20)
        Me.TXT_COLOR_Puntdruk.TabIndex = 10
        '
        'CBO_Puntdruk_Laag
        '
        Me.CBO_Puntdruk_Laag.FormattingEnabled = True
        Me.CBO_Puntdruk_Laag.Location = New System.Drawing.Point(172, 64)
        Me.CBO_Puntdruk_Laag.Name = "CBO_Puntdruk_Laag"
        Me.CBO_Puntdruk_Laag.Size = New System.Drawing.Size(135, 21)
        Me.CBO_Puntdruk_Laag.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Laagnaam:"
        '
        'TXT_Pundruk_HSchaal
        '
        Me.TXT_Pundruk_HSchaal.Location = New System.Drawing.Point(172, 37)
        Me.TXT_Pundruk_HSchaal.Name = "TXT_Pundruk_HSchaal"
        Me.TXT_Pundruk_HSchaal.Size = New System.Drawing.Size(135, 20)
        Me.TXT_Pundruk_HSchaal.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Horizontale verschalingsfactor:"
        '
        'CHK_PuntDrukTekenen
        '
        Me.CHK_PuntDrukTekenen.AutoSize = True
        Me.CHK_PuntDrukTekenen.Location = New System.Drawing.Point(9, 19)
        Me.CHK_PuntDrukTekenen.Name = "CHK_PuntDrukTekenen"
        Me.CHK_PuntDrukTekenen.Size = New System.Drawing.Size(69, 17)
        Me.CHK_PuntDrukTekenen.TabIndex = 5
        Me.CHK_PuntDrukTekenen.Text = "Tekenen"
        Me.CHK_PuntDrukTekenen.UseVisualStyleBackColor = True
        '
        'LBL_Laag_Puntdruk
        '
        Me.LBL_Laag_Puntdruk.AutoSize = True
        Me.LBL_Laag_Puntdruk.Location = New System.Drawing.Point(9, 95)
        Me.LBL_Laag_Puntdruk.Name = "LBL_Laag_Puntdruk"
        Me.LBL_Laag_Puntdruk.Size = New System.Drawing.Size(31, 13)
        Me.LBL_Laag_Puntdruk.TabIndex = 1
        Me.LBL_Laag_Puntdruk.Text = "Kleur"
        '
        'FRM_GEFAnalyser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 636)
        Me.Controls.Add(Me.TAB_GEF)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_GEFAnalyser"
        Me.Text = "Form1"
        Me.TAB_GEF.ResumeLayout(False)
        Me.TabGEFImport.ResumeLayout(False)
        Me.TabGEFImport.PerformLayout()
        Me.GRP_LengteprofielOpties.ResumeLayout(False)
        Me.GRP_LengteprofielOpties.PerformLayout()
        Me.TabInstellingen.ResumeLayout(False)
        Me.GRP_LokaleWrijving.ResumeLayout(False)
        Me.GRP_LokaleWrijving.PerformLayout()
        Me.GRP_Teksten.ResumeLayout(False)
        Me.GRP_Teksten.PerformLayout()
        Me.GRP_Wrijvingsgetal.ResumeLayout(False)
        Me.GRP_Wrijvingsgetal.PerformLayout()
        Me.GRP_Puntdruk.ResumeLayout(False)
        Me.GRP_Puntdruk.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TAB_GEF As System.Windows.Forms.TabControl
    Friend WithEvents TabGEFImport As System.Windows.Forms.TabPage
    Friend WithEvents TabInstellingen As System.Windows.Forms.TabPage
    Friend WithEvents LBL_Laag_Puntdruk As System.Windows.Forms.Label
    Friend WithEvents TXT_GEFLocatie As System.Windows.Forms.TextBox
    Friend WithEvents BTN_Browse As System.Windows.Forms.Button
    Friend WithEvents LBL_Browse As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents BTN_Importeer As System.Windows.Forms.Button
    Friend WithEvents LBL_GEFLijst As System.Windows.Forms.Label
    Friend WithEvents ListView_GEF As System.Windows.Forms.ListView
    Friend WithEvents BTN_DeselectAll As System.Windows.Forms.Button
    Friend WithEvents BTN_SelectAll As System.Windows.Forms.Button
    Friend WithEvents Chk_TekenInLengteProfiel As System.Windows.Forms.CheckBox
    Friend WithEvents CBO_As_Lengteprofiel As System.Windows.Forms.ComboBox
    Friend WithEvents BTN_Close As System.Windows.Forms.Button
    Friend WithEvents CHK_Puntprojectie As System.Windows.Forms.CheckBox
    Friend WithEvents GRP_LengteprofielOpties As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_GRID As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_WisLijst As System.Windows.Forms.Button
    Friend WithEvents CHK_PuntDrukTekenen As System.Windows.Forms.CheckBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents GRP_Puntdruk As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GRP_LokaleWrijving As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_LokaleWrijving_HSchaal As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CHK_LokaleWrijvingTekenen As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GRP_Teksten As System.Windows.Forms.GroupBox
    Friend WithEvents GRP_Wrijvingsgetal As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_Wrijvingsgetal_HSchaal As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CHK_WrijvingsgetalTekenen As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TXT_Pundruk_HSchaal As System.Windows.Forms.TextBox
    Friend WithEvents CBO_LokaleWrijving_Laag As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TXT_Teksthoogte As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CBO_Wrijvingsgetal_Laag As System.Windows.Forms.ComboBox
    Friend WithEvents CBO_Text_Layer As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CBO_Puntdruk_Laag As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TXT_ControleDiepte As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TXT_COLOR_LokaleWrijving As System.Windows.Forms.TextBox
    Friend WithEvents TXT_COLOR_Puntdruk As System.Windows.Forms.TextBox
    Friend WithEvents TXT_COLOR_Text As System.Windows.Forms.TextBox
    Friend WithEvents TXT_COLOR_Wrijvingsgetal As System.Windows.Forms.TextBox
    Friend WithEvents CHK_Civil3DPoints As System.Windows.Forms.CheckBox
    Friend WithEvents BTN_EditConfigfile As System.Windows.Forms.Button
    Friend WithEvents CHK_LocationOnly As System.Windows.Forms.CheckBox

End Class
