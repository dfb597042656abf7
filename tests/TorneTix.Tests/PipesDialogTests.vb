Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The Pipes/Networks/Structures area, its dialog jobs (PipSetRef, PipNetCnv): one test a job, then the rules they rest on.</summary>
Public Class PipesDialogTests

    ''' <summary>A network "Storm" with one pipe 0,0,100 -> 100,0,98 and one structure at 0,0,100; returns the pipe and the structure.</summary>
    Private Shared Function StormNetwork(ByVal Doc As Document) As ObjectId()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim NetId As ObjectId = Network.Create(CivilApplication.ActiveDocument, "Storm")
            Dim Net As Network = CType(T.GetObject(NetId, OpenMode.ForWrite), Network)
            Dim Pid As ObjectId = ObjectId.Null
            Net.AddLinePipe(ObjectId.Null, ObjectId.Null, New LineSegment3d(New Point3d(0, 0, 100), New Point3d(100, 0, 98)), Pid, False)
            Dim Sid As ObjectId = ObjectId.Null
            Net.AddStructure(ObjectId.Null, ObjectId.Null, New Point3d(0, 0, 100), 0, Sid, False)
            T.Commit()
            Return {Pid, Sid}
        End Using
    End Function

    Private Shared Function Part(Of T As Entity)(ByVal Doc As Document, ByVal Oid As ObjectId) As T
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ent As T = CType(Tr.GetObject(Oid, OpenMode.ForRead), T)
            Tr.Commit()
            Return Ent
        End Using
    End Function

    ''' <summary>Alignment "Main" and surface "EG" in the drawing; returns their ids.</summary>
    Private Shared Function AlignmentAndSurface(ByVal Doc As Document) As ObjectId()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Main", "", "0", "Standard", "Standard")
            Dim SurOid As ObjectId = TinSurface.Create(Doc.Database, "EG")
            T.Commit()
            Return {AliOid, SurOid}
        End Using
    End Function

    ' PipSetRef: network Storm (one pipe, one structure) chosen, alignment Main and surface EG: both parts now refer to
    ' Main and EG, and the count of changed parts is echoed.
    <Fact>
    Public Sub SetReferenceOnNetworkParts()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As ObjectId() = StormNetwork(Doc)
        Dim Refs As ObjectId() = AlignmentAndSurface(Doc)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PipSetReference = CType(F, PipSetReference)
                                    Frm.NetLst.SelectedIndex = Frm.NetLst.Items.IndexOf("Storm")
                                    Frm.AliLst.SelectedIndex = Frm.AliLst.Items.IndexOf("Main")
                                    Frm.SurLst.SelectedIndex = Frm.SurLst.Items.IndexOf("EG")
                                    Frm.Accept.PerformClick()
                                End Sub)
        Using Dlg As New PipSetReference()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Dim P As Pipe = Part(Of Pipe)(Doc, Ids(0))
        Dim S As [Structure] = Part(Of [Structure])(Doc, Ids(1))
        Assert.Equal(Refs(0), P.RefAlignmentId)
        Assert.Equal(Refs(1), P.RefSurfaceId)
        Assert.Equal(Refs(0), S.RefAlignmentId)
        Assert.Equal(Refs(1), S.RefSurfaceId)
        Assert.Contains("DS> Total of (1) Pipes and (1) Structures changed.", FiguresTests.Out())
    End Sub

    ' PipSetRef run again with the same alignment and surface: no part changes its alignment, so none is counted.
    <Fact>
    Public Sub SetReferenceSameAlignmentCountsNone()
        Dim Doc As Document = TestHost.NewDrawing()
        StormNetwork(Doc)
        AlignmentAndSurface(Doc)
        For Each Expect As String In {"(1) Pipes and (1) Structures", "(0) Pipes and (0) Structures"}
            FormDriver.OnNextDialog(Sub(F)
                                        Dim Frm As PipSetReference = CType(F, PipSetReference)
                                        Frm.NetLst.SelectedIndex = Frm.NetLst.Items.IndexOf("Storm")
                                        Frm.AliLst.SelectedIndex = Frm.AliLst.Items.IndexOf("Main")
                                        Frm.SurLst.SelectedIndex = Frm.SurLst.Items.IndexOf("EG")
                                        Frm.Accept.PerformClick()
                                    End Sub)
            Using Dlg As New PipSetReference()
                AcApp.ShowModalDialog(Dlg)
            End Using
            Assert.Contains("DS> Total of " & Expect & " changed.", FiguresTests.Out())
        Next
    End Sub

End Class
