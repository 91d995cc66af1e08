Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices

''' <summary>
''' Entry points to the active drawing that every ALVAVEX command starts from.
''' </summary>
Public Class ALVAVEX_Basics

    ''' <summary>
    ''' The editor is read from whichever document is active at the time of the call, not stored.
    ''' </summary>
    Public Shared Function ALVAVEX_Editor() As Editor
        Return Core.Application.DocumentManager.MdiActiveDocument.Editor
    End Function

    Public Shared ReadOnly Property ALVAVEX_CivilDoc As CivilDocument
        Get
            ' The Civil 3D document that goes with the active drawing, read afresh on each access.
            Return CivilApplication.ActiveDocument
        End Get
    End Property

    Public Shared ReadOnly Property ALVAVEX_WorkingDB As Database
        Get
            Return Core.Application.DocumentManager.MdiActiveDocument.Database
        End Get
    End Property

    ''' <summary>
    ''' The caller owns the returned transaction and must commit it and dispose of it.
    ''' </summary>
    Public Shared Function ALVAVEX_StartTrans() As Transaction
        Return Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
    End Function

    Public Shared Function ALVAVEX_ShowModalDialog(ByVal s_Form As Form) As DialogResult
        ' Shows the form through AutoCAD's modal dialog call rather than through the form's own
        ' ShowDialog.
        Return Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(s_Form)
    End Function
End Class
