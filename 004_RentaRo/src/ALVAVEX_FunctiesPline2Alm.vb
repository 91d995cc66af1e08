Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports AcBr = Autodesk.AutoCAD.BoundaryRepresentation
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcCm = Autodesk.AutoCAD.Colors
Imports RentaRo.ALVAVEX_FunctiesAlgemeen
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class ALVAVEX_FunctiesPline2Alm

    ''' <summary>
    ''' Create Profile based on Polyline vertices and Stationing of Alignment
    ''' </summary>
    ''' <param name="s_AlmObjectID"></param>
    ''' <param name="s_ProfileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ProfileFromPline(ByVal s_AlmObjectID As ObjectId, ByVal s_ProfileName As String) As ObjectId
        Dim s_CivilDoc As CivilDocument = CType(ALVAVEX_CivilDoc, CivilDocument)
        Dim s_ALmLayer As Settings.SettingsObjectLayer = _
            s_CivilDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Settings.SettingsObjectLayerType.Profile)

        Dim s_ProfileSettings As Settings.SettingsCmdCreateProfileLayout = _
            s_CivilDoc.Settings.GetSettings(Of Settings.SettingsCmdCreateProfileLayout)

        ' The profile is created by layout along the alignment, without any geometry. Its layer
        ' comes from the drawing's profile object-layer setting, and its style and label set come
        ' from the profile layout command settings.
        Dim s_ProfileOID As ObjectId = Profile.CreateByLayout( _
            s_ProfileName, _
            s_AlmObjectID, _
            s_ALmLayer.LayerId, _
            s_ProfileSettings.StyleSettings.ProfileStyleId.Value, _
            s_ProfileSettings.StyleSettings.ProfileLabelSetId.Value)

        Return s_ProfileOID

    End Function


End Class
