' Turns cone-test rows into soil-type labels. FillAnalyseTabel reads a semicolon-separated
' configuration file into a table of Fs, PuntDruk and GrondSoort rows. FillSWTable then walks
' every row of GEFWaarden and compares its Fs and PuntDruk against line segments formed by
' consecutive rows of GEFAnalyser.AnalyseTabel. It writes the first matching soil type into a
' grondsoort column. Both methods show any exception in a message box and return False instead of
' throwing, so callers must check the Boolean result.
Imports System.IO
Public Class MateriaalToekenning

    ''' <summary>
    ''' Rebuilds the table from scratch on every call, so rows from an earlier run are dropped. A
    ''' file with only blank or comment lines yields a table with columns but no rows.
    ''' </summary>
    Public Shared Function FillAnalyseTabel() As Boolean
        Try
            'Tabel aanmaken eisen verstelbare parameters
            ' --> filesysteem met gebruikersinstellingen
            AnalyseTabel = New DataTable
            Dim AT_fs As New DataColumn("Fs")
            AT_fs.DataType = System.Type.GetType("System.Double")
            AnalyseTabel.Columns.Add(AT_fs)
            Dim AT_pd As New DataColumn("PuntDruk")
            AT_pd.DataType = System.Type.GetType("System.Double")
            AnalyseTabel.Columns.Add(AT_pd)
            Dim AT_Grondsoort As New DataColumn("GrondSoort")
            AT_Grondsoort.DataType = System.Type.GetType("System.String")
            AnalyseTabel.Columns.Add(AT_Grondsoort)

            'Overzicht grondsoorten aanvullen vanuit configuratie
            Dim BestandConfig As String = ConfigFile
            ' Each data line needs at least three semicolon-separated fields, and extra fields are
            ' ignored. For example "150;3;X" becomes Fs 1.5, PuntDruk 3 and GrondSoort X.
            Using sr As New StreamReader(BestandConfig)
            Dim Lijn As String
            Dim ATRij As DataRow
            While Not sr.EndOfStream
                Lijn = sr.ReadLine
                ' Blank lines are skipped, and so are lines starting with "!", which are comments.
                If Lijn.Trim <> "" AndAlso Lijn.Substring(0, 1) <> "!" Then
                    ' Only the very first character is tested for "!", so a line with spaces
                    ' before the "!" is read as data.
                    Dim RijInfo() As String = Lijn.Split(";"c)
                    ATRij = AnalyseTabel.NewRow()
                    ' CDbl parses with the current culture, so the decimal separator in the file
                    ' must match it. A non-numeric value or a missing field raises an exception
                    ' that ends the read and leaves the rows added so far in the table.
                    ATRij.Item("Fs") = CDbl(RijInfo(0)) / 100
                    ATRij.Item("PuntDruk") = CDbl(RijInfo(1))
                    ATRij.Item("Grondsoort") = RijInfo(2)

                    AnalyseTabel.Rows.Add(ATRij)

                End If
            End While
            End Using

            Return True
        Catch ex As Exception
            ' A missing or unreadable configuration file also lands here.
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Needs GEFWaarden rows with "Fs" and "PuntDruk" columns as well as the H_FS column, and a
    ''' threshold table laid out in blocks of three rows.
    ''' </summary>
    Public Shared Function FillSWTable() As Boolean
        Try
            'GEF-tabel aanvullen
            Dim GrondsoortColumn As New DataColumn(GEFAnalyser.H_Grondsoort)
            GrondsoortColumn.DataType = System.Type.GetType("System.String")
            Try
                ' Adding a column whose name already exists throws. The empty handler lets
                ' repeated calls reuse the existing column, and rows that match nothing then keep
                ' the value written by the earlier call.
                GEFWaarden.Columns.Add(GrondsoortColumn)
            Catch ex As Exception

            End Try

            For i As Integer = 0 To GEFWaarden.Rows.Count - 1
                Dim GWRij As DataRow = GEFWaarden.Rows(i)
                Dim ind As Integer = 0
                ' Rows whose Fs is null or zero are skipped and get no soil type.
                If Not IsDBNull(GWRij.Item(GEFAnalyser.H_FS)) Then
                    If GWRij.Item(GEFAnalyser.H_FS) <> 0 Then
                        ' The table is read in blocks of three rows. Index pairs (0,1) and (1,2)
                        ' form the two segments of the first block, (3,4) and (4,5) the next, and
                        ' so on up to the pair (16,17). A block's third row only ever serves as an
                        ' end point, and rows after index 17 are never read.
                        While ind < GEFAnalyser.AnalyseTabel.Rows.Count
                            ' Segments are tried in table order and the first hit wins, so earlier
                            ' blocks take precedence over later ones.
                            Select Case ind
                                Case 0, 1
                                    Dim ATRij1 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind)
                                    Dim ATRij2 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind + 1)

                                    ' Both bounds are strict, so an Fs equal to a threshold row's
                                    ' Fs falls in no segment of this pair. Row ind+1 must exist; a
                                    ' table that ends mid-block makes this lookup throw, and the
                                    ' whole method then returns False.
                                    If GWRij.Item(GEFAnalyser.H_FS) > ATRij1.Item("FS") And GWRij.Item(GEFAnalyser.H_FS) < ATRij2.Item("FS") Then
                                        'Bereken puntdruk
                                        Dim vergelijkingswaarde As Double = ATRij1.Item("PuntDruk") + (ATRij2.Item("PuntDruk") - ATRij1.Item("PuntDruk")) / (ATRij2.Item("Fs") - ATRij1.Item("Fs")) * (GWRij.Item("Fs") - ATRij1.Item("FS"))
                                        ' The threshold is a linear interpolation of PuntDruk
                                        ' between the two rows. For example, rows (Fs 0.01,
                                        ' PuntDruk 2) and (Fs 0.03, PuntDruk 6) with a measured Fs
                                        ' of 0.02 give 2 + 4/0.02 × 0.01 = 4. A PuntDruk of 5 then
                                        ' takes the first row's soil type, and 3 does not.
                                        If GWRij.Item("PuntDruk") >= vergelijkingswaarde Then
                                            GWRij.Item(GEFAnalyser.H_Grondsoort) = ATRij1.Item("GrondSoort")
                                            ' Pushing ind past the row count of any table under
                                            ' 10000 rows makes the While condition fail on its
                                            ' next test. Continue While skips the +1 below, so
                                            ' this ends the search for the current row.
                                            ind = ind + 10000
                                            Continue While
                                        End If
                                    End If

                                ' Same test as the block above, applied to the next group of three
                                ' threshold rows. This case and the later ones read the measured
                                ' value through the literal "Fs" column name rather than H_FS.
                                Case 3, 4
                                    Dim ATRij1 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind)
                                    Dim ATRij2 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind + 1)

                                    If GWRij.Item("Fs") > ATRij1.Item("Fs") And GWRij.Item("Fs") < ATRij2.Item("Fs") Then
                                        'Bereken puntdruk
                                        Dim vergelijkingswaarde As Double = ATRij1.Item("PuntDruk") + (ATRij2.Item("PuntDruk") - ATRij1.Item("PuntDruk")) / (ATRij2.Item("Fs") - ATRij1.Item("Fs")) * (GWRij.Item("Fs") - ATRij1.Item("FS"))
                                        If GWRij.Item("PuntDruk") >= vergelijkingswaarde Then
                                            GWRij.Item(GEFAnalyser.H_Grondsoort) = ATRij1.Item("GrondSoort")
                                            ind = ind + 10000
                                            Continue While
                                        End If
                                    End If
                                Case 6, 7
                                    Dim ATRij1 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind)
                                    Dim ATRij2 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind + 1)

                                    If GWRij.Item("Fs") > ATRij1.Item("Fs") And GWRij.Item("Fs") < ATRij2.Item("Fs") Then
                                        'Bereken puntdruk
                                        Dim vergelijkingswaarde As Double = ATRij1.Item("PuntDruk") + (ATRij2.Item("PuntDruk") - ATRij1.Item("PuntDruk")) / (ATRij2.Item("Fs") - ATRij1.Item("Fs")) * (GWRij.Item("Fs") - ATRij1.Item("FS"))
                                        If GWRij.Item("PuntDruk") >= vergelijkingswaarde Then
                                            GWRij.Item(GEFAnalyser.H_Grondsoort) = ATRij1.Item("GrondSoort")
                                            ind = ind + 10000
                                            Continue While
                                        End If
                                    End If
                                Case 9, 10
                                    Dim ATRij1 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind)
                                    Dim ATRij2 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind + 1)

                                    If GWRij.Item("Fs") > ATRij1.Item("Fs") And GWRij.Item("Fs") < ATRij2.Item("Fs") Then
                                        'Bereken puntdruk
                                        Dim vergelijkingswaarde As Double = ATRij1.Item("PuntDruk") + (ATRij2.Item("PuntDruk") - ATRij1.Item("PuntDruk")) / (ATRij2.Item("Fs") - ATRij1.Item("Fs")) * (GWRij.Item("Fs") - ATRij1.Item("FS"))
                                        If GWRij.Item("PuntDruk") >= vergelijkingswaarde Then
                                            GWRij.Item(GEFAnalyser.H_Grondsoort) = ATRij1.Item("GrondSoort")
                                            ind = ind + 10000
                                            Continue While
                                        End If
                                    End If
                                Case 12, 13
                                    Dim ATRij1 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind)
                                    Dim ATRij2 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind + 1)

                                    If GWRij.Item("Fs") > ATRij1.Item("Fs") And GWRij.Item("Fs") < ATRij2.Item("Fs") Then
                                        'Bereken puntdruk
                                        Dim vergelijkingswaarde As Double = ATRij1.Item("PuntDruk") + (ATRij2.Item("PuntDruk") - ATRij1.Item("PuntDruk")) / (ATRij2.Item("Fs") - ATRij1.Item("Fs")) * (GWRij.Item("Fs") - ATRij1.Item("FS"))
                                        If GWRij.Item("PuntDruk") >= vergelijkingswaarde Then
                                            GWRij.Item(GEFAnalyser.H_Grondsoort) = ATRij1.Item("GrondSoort")
                                            ind = ind + 10000
                                            Continue While
                                        End If
                                    End If
                                Case 15, 16
                                    Dim ATRij1 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind)
                                    Dim ATRij2 As DataRow = GEFAnalyser.AnalyseTabel.Rows(ind + 1)

                                    If GWRij.Item("Fs") > ATRij1.Item("Fs") And GWRij.Item("Fs") < ATRij2.Item("Fs") Then
                                        'Bereken puntdruk
                                        Dim vergelijkingswaarde As Double = ATRij1.Item("PuntDruk") + (ATRij2.Item("PuntDruk") - ATRij1.Item("PuntDruk")) / (ATRij2.Item("Fs") - ATRij1.Item("Fs")) * (GWRij.Item("Fs") - ATRij1.Item("FS"))
                                        If GWRij.Item("PuntDruk") >= vergelijkingswaarde Then
                                            GWRij.Item(GEFAnalyser.H_Grondsoort) = ATRij1.Item("GrondSoort")
                                            ind = ind + 10000
                                            Continue While
                                        End If
                                    End If
                                ' Indices 2, 5, 8, 11, 14 and 17 fall through without a test.
                                Case Else

                            End Select
                            ' Reached when the current segment did not match; moves on to the next
                            ' index.
                            ind = ind + 1
                        End While
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            ' Any failure during classification, including a missing threshold row, stops the
            ' loop. Rows labelled before the failure keep their new values.
            MsgBox(ex.Source & " - " & ex.Message)
            Return False
        End Try
    End Function

End Class
