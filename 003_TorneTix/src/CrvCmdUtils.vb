' Adds the complement of a picked arc: a copy that covers the rest of its circle, while the
' original stays unchanged.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports DotNetSupp

Partial Public Module CrvCmdUtils

   Public Sub Complement()

      SetCommandHelp(ActEdt, "")

      Dim oTPE As New PromptEntityOptions(vbLf & "DS> Select Existing Arc: ")
      oTPE.SetRejectMessage(vbLf & "DS> Selection Error !")
      oTPE.AddAllowedClass(GetType(Arc), True)
      Dim oTPR As PromptEntityResult = ActEdt.GetEntity(oTPE)
      If oTPR.Status <> PromptStatus.OK Then Exit Sub

      Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction

         Dim oBTRmodel As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

         Dim ArcEnt As Arc = oTPR.ObjectId.GetObject(OpenMode.ForRead)
         Dim ArcSym As Arc = ArcEnt.Clone

         With ArcSym
           ' Since an Arc sweeps counterclockwise from start to end, swapping turns a
           ' 0-to-90-degree copy into 90-to-0, covering the other 270 degrees; VB passes the
           ' properties by copy-in, copy-out.
           SwapWith(.StartAngle, .EndAngle)
         End With

         oBTRmodel.AppendEntity(ArcSym)
         ocmtran.AddNewlyCreatedDBObject(ArcSym, True)

         ocmtran.Commit()

      End Using

   End Sub

End Module
