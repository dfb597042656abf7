' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): a general segment label shown as a tag.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Partial Public Class GeneralSegmentLabel
        ''' <summary>Stand-in's own: the tag the host's tag numbering gave the label (e.g. "L7").</summary>
        Friend TagText As String = ""

        ''' <summary>With its line label style in tag mode: a block reference at the label whose block holds the tag as MText; else as any label.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim S As Styles.LabelStyle = TryCast(LineLabelStyleId.Target, Styles.LabelStyle)
            If S Is Nothing OrElse S.Properties.Label.DisplayMode.Value <> Styles.LabelDisplayModeType.Tag Then MyBase.Explode(EntitySet) : Return
            Dim Blk As New BlockTableRecord()
            Blk.Entities.Add(New MText() With {.Contents = TagText})
            EntitySet.Add(New BlockReference() With {.BlockRec = Blk, .Position = LabelLocation})
        End Sub
    End Class

End Namespace
