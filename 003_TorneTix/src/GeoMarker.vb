' Creates geographic position markers in model space and reads their position, label and notes
' back, and both functions need an open transaction.
Imports TAS = Autodesk.AutoCAD.Geometry
Imports Ads = Autodesk.AutoCAD.DatabaseServices
Imports Aco = Autodesk.AutoCAD.Colors
Imports Acc = Autodesk.AutoCAD.ApplicationServices.Core

Public Module GeoMarker
  Public Const PosMrkSup As Boolean = True

  ''' <summary>
  ''' Uses the top transaction, which must already be open. The marker size comes from
  ''' GEOMARKPOSITIONSIZE, the label sits two sizes away at azimuth 45°, and the landing gap is a
  ''' quarter of the label's text height.
  ''' </summary>
  Public Function Add(LocDat As MarkerData) As Ads.ObjectId
    Add = Ads.ObjectId.Null
    Dim AcTrans As Ads.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
    Dim ModRec As Ads.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), Ads.OpenMode.ForWrite)
    Dim PosMrkSze As Double = Acc.Application.GetSystemVariable("GEOMARKPOSITIONSIZE")
    Using AcMTxt As New Ads.MText
      AcMTxt.SetDatabaseDefaults()
      AcMTxt.Location = SupExtMath.PntPolar(LocDat.InsPnt, 45.0R, PosMrkSze * 2.0R, Double.MinValue)
      AcMTxt.Contents = LocDat.TxtStr
      Dim AcPosMrk As New Ads.GeoPositionMarker
      AcPosMrk.SetDatabaseDefaults()
      AcPosMrk.Position = LocDat.InsPnt : AcPosMrk.Radius = PosMrkSze : AcPosMrk.MText = AcMTxt
      AcPosMrk.LandingGap = AcMTxt.TextHeight * 0.25 : AcPosMrk.Notes = LocDat.NotStr
      ModRec.AppendEntity(AcPosMrk) : AcTrans.AddNewlyCreatedDBObject(AcPosMrk, True)
      Add = AcPosMrk.ObjectId
    End Using
  End Function

  Public Structure MarkerData
    Public InsPnt As TAS.Point3d
    Public TxtStr As String
    Public NotStr As String
  End Structure

  Public Function GetData(ChkOid As Ads.ObjectId) As MarkerData
    GetData = Nothing : GetData.TxtStr = "???" : GetData.NotStr = ""
    ' ChkOid must refer to a GeoPositionMarker, or the conversion fails.
    Dim AcPosMrk As Ads.GeoPositionMarker = ChkOid.GetObject(Ads.OpenMode.ForRead)
    GetData.InsPnt = AcPosMrk.Position
    GetData.TxtStr = AcPosMrk.Text
    GetData.NotStr = AcPosMrk.Notes
  End Function

End Module
