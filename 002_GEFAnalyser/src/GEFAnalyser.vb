Imports Microsoft.Win32
Imports System.Data
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports GEFAnalyser.GEFAnalyser

Public Class GEFAnalyser
    Public Const CONFIG_LOCATION As String = "Data\Reports\Net\BNL\GEFAnalyser.Config"

    Public Shared ReadOnly Property ConfigFile As String
        Get
            'Registry key to store install directory
            Dim regkey As RegistryKey = Microsoft.Win32.Registry.LocalMachine
            'Get current user registry and open subkey
            Dim autocadRegkey As String = HostApplicationServices.Current.UserRegistryProductRootKey
            ' The content folder comes from HKLM under the current product's root key.
            ' CONFIG_LOCATION is appended with no separator, so the registry value has to end in a
            ' backslash. If the subkey is missing, OpenSubKey returns Nothing and this line
            ' throws. The subkey is closed again after the read.
            Using contentKey As RegistryKey = regkey.OpenSubKey(autocadRegkey)
                ConfigFile = CStr(contentKey.GetValue("AECCContent_Dir")) & CONFIG_LOCATION
            End Using
        End Get
    End Property

    ''' <summary>
    ''' These shared fields carry state between files. ImportGEF resets the column names,
    ''' GEFWaarden, the coordinates and the void values, so a file without #XYID or #ZID has
    ''' coordinates 0, which the import form asks for.
    ''' </summary>
    Public Shared GEFFiles() As String, GEFFolder As String, ColorLokaleWrijving As Drawing.Color, ColorWrijvingsgetal As Drawing.Color, ColorText As Drawing.Color, g_alignArr() As Object, ColorPuntDruk As Drawing.Color, AnalyseTabel As System.Data.DataTable, DrawGrid As Boolean, GEFWaarden As System.Data.DataTable, H_PuntDruk As String, Laagdikte As Double, H_FS As String, H_Grondsoort As String, Controlediepte As Object, H_Index As String, H_LokaleWrijving As String, H_SondeerLengte As String, LP As String, XCoord As Double, YCoord As Double, ZCoord As Double, LfScale As Double, QcScale As Double, teksthoogte As Double, tekenQC As Boolean, tekenLF As Boolean, QCLayer As String, LFLayer As String, TextLayer As String, Aantalkolommen As Short, ColumnVoid() As Double, FsScale As Double, tekenFS As Boolean, FSLayer As String
    'Declare commandmethods 
    <CommandMethod("GEFAnalyser")> Public Sub GefAnalyser()
        If GetCivilObjects.Civil3DObtained = True Then
            Dim dialog As New FRM_GEFAnalyser
            dialog.Show()
        End If
    End Sub

    <CommandMethod("GEFTEST")> Public Sub Geftest()
        If GetCivilObjects.Civil3DObtained = True Then
            Dim dummy As Boolean = C3D_Functions.TestPTGroup
        End If
    End Sub
End Class

Public Class GetCivilObjects
    'Declaration of public variables
    Public Shared AcadDoc As Document
    Public Shared CivilDoc As CivilDocument
    Public Shared m_tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager

    Public Shared Function Civil3DObtained() As Boolean
        'Get acad document
        Try
            ' Only AutoCAD runtime exceptions are turned into False. Any other exception type
            ' propagates to the command.
            AcadDoc = Core.Application.DocumentManager.MdiActiveDocument

            'Get civil 3D document
            CivilDoc = CivilApplication.ActiveDocument

            'Get transaction manager
            m_tm = AcadDoc.Database.TransactionManager

            Return True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
    End Function
End Class

Public Class ImportGEF
    ''' <summary>
    ''' With exponent "000" the mantissa is returned unchanged. Otherwise it is scaled: ("1.234",
    ''' "+", "002") gives 123.4 and ("1.234", "-", "002") gives 0.01234. GEF numbers always have a
    ''' decimal point, whatever the regional settings, so they are read with the invariant culture.
    ''' </summary>
    Public Shared Function GEFWaarde(ByVal GEFInput, ByVal GEFSign, ByVal GEFExponent) As Double
        If GEFExponent = "000" Then 'GEFExponent=000 omdat er juist is de waarde in is gevoerd ipv de exponent
            GEFWaarde = Double.Parse(GEFInput, Globalization.CultureInfo.InvariantCulture)
        Else
            If GEFSign = "+" Then
                GEFWaarde = Double.Parse(GEFInput, Globalization.CultureInfo.InvariantCulture) * 10 ^ CInt(GEFExponent)
            Else
                GEFWaarde = Double.Parse(GEFInput, Globalization.CultureInfo.InvariantCulture) * 10 ^ (-1 * CInt(GEFExponent))
            End If
        End If
    End Function

    Public Shared Function ImportGEFBestand(ByVal CurrentFile As String, ByVal definitionOnly As Boolean) As Boolean
        Try
            'definitionOnly -> Only the header of the GEF file should be checked
            'http://www.gef.nl/Formaat_Def/SST-GEF_versie-4.01_2006-05-02.pdf

            'Create dataset
            Dim dataset As New DataSet()
            Dim lineCounter As Integer = 0 'Count the lines in the .gef file
            Dim FirstScan As Integer, LastScan As Integer
            Dim ColumnsDefined As Boolean


            'Reset all variables
            H_Grondsoort = "Grondsoort"
            H_Index = "Index"
            H_LokaleWrijving = "LokaleWrijving"
            H_PuntDruk = "PuntDruk"
            H_SondeerLengte = "SondeerLengte"
            H_FS = "FS"
            XCoord = 0
            YCoord = 0
            ZCoord = 0
            ColumnVoid = {-9999, -9999, -9999, -9999, -9999, -9999, -9999, -9999}

            'Create data table for GEF file
            GEFWaarden = New System.Data.DataTable
            'Create column
            Dim SLColumn = New DataColumn(H_SondeerLengte)
            SLColumn.DataType = Type.GetType("System.Double")
            GEFWaarden.Columns.Add(SLColumn)

            'Create column
            Dim PDColumn As DataColumn
            PDColumn = New DataColumn(H_PuntDruk)
            PDColumn.DataType = Type.GetType("System.Double")
            GEFWaarden.Columns.Add(PDColumn)

            'Create column
            Dim LWColumn As DataColumn
            LWColumn = New DataColumn(H_LokaleWrijving)
            LWColumn.DataType = Type.GetType("System.Double")
            GEFWaarden.Columns.Add(LWColumn)

            'Create column
            Dim FSColumn = New DataColumn(H_FS)
            FSColumn.DataType = Type.GetType("System.Double")
            GEFWaarden.Columns.Add(FSColumn)


            'Read file for headers and data
            Using CurrentStreamReader As New IO.StreamReader(GEFFolder & "\" & CurrentFile) 'Read GEF file
            While CurrentStreamReader.EndOfStream <> True
                Dim GEFSourceString As String = CurrentStreamReader.ReadLine
                If GEFSourceString.StartsWith("#") = True Then
                    'All lines starting with # are header lines, so these should be reas
                    'Get the first scanned line
                    Try
                        If GEFSourceString.StartsWith("#FIRSTSCAN") Then
                            ' Takes everything after the first "=" with leading spaces trimmed. If
                            ' parsing fails the file is not imported.
                            FirstScan = CInt(GEFSourceString.Substring(GEFSourceString.IndexOf("=") + 1, GEFSourceString.Length - GEFSourceString.IndexOf("=") - 1).TrimStart)
                        End If
                    Catch ex As System.Exception
                        Return False
                    End Try
                    'Get the last scanned line
                    Try
                        If GEFSourceString.StartsWith("#LASTSCAN") Then
                            LastScan = CInt(GEFSourceString.Substring(GEFSourceString.IndexOf("=") + 1, GEFSourceString.Length - GEFSourceString.IndexOf("=") - 1).TrimStart)
                        End If
                    Catch ex As System.Exception
                        Return False
                    End Try
                    'Get the XY Coordinates from the GEF file
                    Try
                        If GEFSourceString.StartsWith("#XYID") Then
                            Dim temp() As String = GEFSourceString.Split(CChar(",")) 'Extract the XY from the gefsourcestring
                            ' X and Y are the second and third comma-separated fields. The first
                            ' field is skipped.
                            XCoord = Double.Parse(temp(1).TrimStart, Globalization.CultureInfo.InvariantCulture)
                            YCoord = Double.Parse(temp(2).TrimStart, Globalization.CultureInfo.InvariantCulture)
                        End If
                    Catch ex As System.Exception
                    End Try
                    'Get Z-coordinates
                    Try
                        If GEFSourceString.StartsWith("#ZID") Then
                            ZCoord = Double.Parse(GEFSourceString.Split(CChar(","))(1).TrimStart, Globalization.CultureInfo.InvariantCulture)
                        End If
                    Catch ex As System.Exception
                    End Try
                    'Get the number of columns
                    Try
                        If GEFSourceString.StartsWith("#COLUMN") Then
                            GEFSourceString.Replace(" ", "")
                            If GEFSourceString.StartsWith("#COLUMN=") Then
                                ColumnsDefined = True
                                Aantalkolommen = CInt(GEFSourceString.Substring(GEFSourceString.IndexOf("=") + 1, GEFSourceString.Length - GEFSourceString.IndexOf("=") - 1))
                                ' The void array is sized here, so #COLUMN= must come before any
                                ' #COLUMNVOID line. Otherwise the index below fails and that void
                                ' value is silently dropped.
                                ReDim Preserve ColumnVoid(Aantalkolommen - 1) 'Redim void array
                            End If
                            If GEFSourceString.StartsWith("#COLUMNVOID=") Then
                                ' "#COLUMNVOID= 3, 999" splits into "#COLUMNVOID=", "3", "" and
                                ' "999". That is why the column number is temp(1) and the value is
                                ' temp(3). Column numbers are 1-based.
                                Dim temp() As String = GEFSourceString.Split(CChar(" "), CChar(",")) 'Extract the column number and void value from the gefsourcestring
                                Dim Kolomnr As Short = CDbl(temp(1).TrimStart), Waarde As Double = Double.Parse(temp(3).TrimStart, Globalization.CultureInfo.InvariantCulture) 'Get column number
                                ColumnVoid(Kolomnr - 1) = Waarde
                            End If
                        End If
                    Catch ex As System.Exception
                    End Try


                    Try
                        If GEFSourceString.StartsWith("#EOH") Then
                            'End of definition part
                            Dim Regels As Integer = LastScan - FirstScan
                        End If
                    Catch ex As System.Exception
                    End Try
                Else
                    'Gev data should be saved
                    'Got next line to get data from
                    If GEFSourceString.Trim = "" Then
                        Continue While
                    Else
                        ' lineCounter is raised only after this check, so a definition-only pass
                        ' still reads two data lines before stopping.
                        If definitionOnly = True And lineCounter > 1 Then
                            Exit While
                        Else
                            ' A data line reached before any #COLUMN= header ends the import with
                            ' the default result False.
                            If Not ColumnsDefined Then
                                MsgBox("Dit is geen geldig GEF bestand. De toepassing wordt afgesloten!")
                                Exit Function
                            End If
                            'Definition part has been read and header of GEF file has been checked
                            lineCounter = lineCounter + 1
                            Dim tempString As String = ""
                            ' Data lines are counted from 1, skipping blank lines, and only those
                            ' between FIRSTSCAN and LASTSCAN are kept. If neither header is
                            ' present both stay 0 and no row is added.
                            If lineCounter >= FirstScan And lineCounter <= LastScan Then
                                'Get the value from the selected column ColumnNo
                                Dim index As Short = 0, previous As Char, tempchar As Char
                                GEFSourceString = GEFSourceString.Trim
                                ' Collapses each run of spaces into one "|" separator. For
                                ' example, "1.0   2.5 0.3" becomes "1.0|2.5|0.3". After Trim the
                                ' first character is never a space, so index - 1 stays in range.
                                While index <= GEFSourceString.Length - 1
                                    tempchar = CChar(GEFSourceString.Substring(index, 1))
                                    If tempchar <> " " Then
                                        tempString = tempString & tempchar
                                    End If
                                    If tempchar = " " Then
                                        previous = CChar(GEFSourceString.Substring(index - 1, 1))
                                        If previous <> " " Then
                                            tempString = tempString & "|"
                                        End If
                                    End If

                                    index = index + 1
                                End While
                                Dim Kolommen() As String = tempString.Split(CChar("|")) 'Split the line into its columns

                                Dim newRow As DataRow = GEFWaarden.NewRow
                                'Fill datatable with values
                                Dim Waarde As String
                                'Get Sondeerlengte
                                Waarde = Kolommen(0)
                                If Waarde.Contains("e") Then
                                    ' The last three characters are the exponent digits, and the
                                    ' character after "e" is the sign. The mantissa drops the last
                                    ' five characters. So "1.234e+002" gives mantissa "1.234",
                                    ' sign "+" and exponent "002". Only a lowercase "e" is
                                    ' recognised.
                                    Dim Exponent As String = Waarde.Substring(Waarde.Length - 3, 3), sign As String = Waarde.Substring(Waarde.IndexOf("e") + 1, 1)
                                    newRow(H_SondeerLengte) = GEFWaarde(Waarde.Substring(0, Waarde.Length - 5), sign, Exponent)
                                Else
                                    ' Negative depths are stored as positive. Values in exponent
                                    ' form are not flipped.
                                    If Double.Parse(Waarde, Globalization.CultureInfo.InvariantCulture) < 0 Then
                                        newRow(H_SondeerLengte) = -Double.Parse(Waarde, Globalization.CultureInfo.InvariantCulture)
                                    Else
                                        newRow(H_SondeerLengte) = Double.Parse(Waarde, Globalization.CultureInfo.InvariantCulture)
                                    End If
                                End If

                                'Get Punt druk
                                Waarde = Kolommen(1)
                                If Waarde.Contains("e") Then
                                    Dim Exponent As String = Waarde.Substring(Waarde.Length - 3, 3), sign As String = Waarde.Substring(Waarde.IndexOf("e") + 1, 1)
                                    newRow(H_PuntDruk) = GEFWaarde(Waarde.Substring(0, Waarde.Length - 5), sign, Exponent)
                                Else
                                    newRow(H_PuntDruk) = Double.Parse(Waarde, Globalization.CultureInfo.InvariantCulture)
                                End If

                                'Get lokale wrijving
                                If Aantalkolommen > 2 Then
                                    Waarde = Kolommen(2)
                                    If Waarde.Contains("e") Then
                                        Dim Exponent As String = Waarde.Substring(Waarde.Length - 3, 3), sign As String = Waarde.Substring(Waarde.IndexOf("e") + 1, 1)
                                        newRow(H_LokaleWrijving) = GEFWaarde(Waarde.Substring(0, Waarde.Length - 5), sign, Exponent)
                                    Else
                                        newRow(H_LokaleWrijving) = Double.Parse(Waarde, Globalization.CultureInfo.InvariantCulture)
                                    End If

                                    ' A zero cone resistance would divide by zero. Friction equal
                                    ' to the void value of the third column is treated as missing.
                                    ' Both cases store FS as 0.
                                    If newRow(H_PuntDruk) <> 0 And newRow(H_LokaleWrijving) <> ColumnVoid(2) Then
                                        ' The ratio is stored as a plain fraction, not a
                                        ' percentage. For example, 0.05 / 5.0 gives 0.01.
                                        newRow(H_FS) = Math.Abs(newRow(H_LokaleWrijving) / newRow(H_PuntDruk))
                                    Else
                                        newRow(H_FS) = 0
                                    End If


                                End If


                                GEFWaarden.Rows.Add(newRow)
                            End If

                        End If
                    End If
                End If
            End While
            End Using
            Laagdikte = 1
            If GEFWaarden.Rows.Count > 2 Then
                ' Layer thickness is the depth step between the second and third rows, for example
                ' 0.04 - 0.02 = 0.02. It falls back to 1 when there are fewer than three rows.
                Laagdikte = CDbl(GEFWaarden.Rows(2)(0) - GEFWaarden.Rows(1)(0))
            End If

            'Add datatable with GEF values to dataset
            dataset.Tables.Add(GEFWaarden)
            Return True

        Catch ex As System.Exception

            ' Errors in individual header lines are swallowed above. Only failures outside those
            ' blocks, such as opening the file or parsing data values, reach here.
            Return False
        End Try
    End Function

End Class
