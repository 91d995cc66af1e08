Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

' The commands work on the one active drawing, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the host does for the tests: a new drawing, the answers to the editor's prompts, the
''' command line's text, and a user who closes the dialogs that come up.
''' </summary>
Module Host
    Private output As StringWriter
    Private ReadOnly answers As New Queue(Of String)

    Public Function NewDrawing() As Database
        Dim doc As Document = Core.Application.DocumentManager.Add("")
        answers.Clear()
        doc.Editor.Input = Function(m) If(answers.Count > 0, answers.Dequeue(), Nothing)
        output = New StringWriter
        Console.SetOut(output)
        Return doc.Database
    End Function

    ''' <summary>The lines a user types at the next prompts.</summary>
    Public Sub Answer(ParamArray lines() As String)
        For Each line As String In lines
            answers.Enqueue(line)
        Next
    End Sub

    ''' <summary>What the commands wrote on the command line.</summary>
    Public ReadOnly Property CommandLine As String
        Get
            Return output.ToString()
        End Get
    End Property

    Public Function Objects(Of T)() As List(Of T)
        Return Core.Application.DocumentManager.MdiActiveDocument.Database.Objects.OfType(Of T).ToList()
    End Function

    Public Function Add(Of T As Entity)(db As Database, e As T) As T
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            db.ModelSpace.AppendEntity(e)
            tr.AddNewlyCreatedDBObject(e, True)
            tr.Commit()
        End Using
        Return e
    End Function

    ''' <summary>A 3D polyline; with a label, it has the MXGENIO1 xrecord of the Genio importer.</summary>
    Public Function MxString(db As Database, label As String, ParamArray vertices() As Point3d) As Polyline3d
        Dim pl As Polyline3d = Add(db, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(vertices), False))
        If label IsNot Nothing Then
            pl.CreateExtensionDictionary()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim dict As DBDictionary = tr.GetObject(pl.ExtensionDictionary, OpenMode.ForWrite)
                dict.SetAt("MXGENIO1", New Xrecord With {.Data = New ResultBuffer(New TypedValue(DxfCode.Text, "GENIO"), New TypedValue(DxfCode.Text, "1"), New TypedValue(DxfCode.Text, "0"), New TypedValue(DxfCode.Text, label))})
                tr.Commit()
            End Using
        End If
        Return pl
    End Function

    Public Function P(x As Double, y As Double, Optional z As Double = 0) As Point3d
        Return New Point3d(x, y, z)
    End Function

    ''' <summary>A square of 10 around (dx,0) with an inner point (dx+5,1), so that the bottom
    ''' triangle has an angle over 90 degrees facing the border edge from (dx,0) to (dx+10,0).</summary>
    Public Function Square(surface As TinSurface, dx As Double) As TinSurface
        Dim p1 = P(dx, 0), p2 = P(dx + 10, 0), p3 = P(dx + 10, 10), p4 = P(dx, 10), q = P(dx + 5, 1)
        surface.AddTriangle(p1, p2, q)
        surface.AddTriangle(p2, p3, q)
        surface.AddTriangle(p3, p4, q)
        surface.AddTriangle(p4, p1, q)
        Return surface
    End Function

    ''' <summary>
    ''' Runs action while a user answers each modal form it shows: handle may fill the form in;
    ''' then its accept button is clicked, or it is closed. Returns the message boxes' texts.
    ''' </summary>
    Public Function WithDialogs(action As Action, Optional handle As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                       ' Mono's message box keeps its text in the field msgbox_text.
                                       Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       If field IsNot Nothing Then texts.Add(CStr(field.GetValue(f)))
                                       If handle IsNot Nothing AndAlso field Is Nothing Then handle(f)
                                       If Not f.Visible Then Continue For
                                       If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function
End Module
