' Drives an interactive drag that moves a PadBuilder pad with the cursor and redraws its outline,
' slope vectors and daylight boundary. Sampler turns cursor motion or a + or - keyword into an
' offset, moves the pad, and reruns BuildVectors, ProjectVectors and BuildBoundary in that order.
' It then writes elevations, and volumes when requested, into MsgStr. MsgStr is shared with the
' point monitor, which shows it as cursor tooltip text, and with the status bar. WorldDraw only
' reads the builder's current lists.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports DotNetSupp

Public Class SurPadDesJig
    Inherits DrawJig

#Region "  Variables  "

    '---Public---
    Public DrwCol As Integer = 8
    ''' <summary>
    ''' JigPnt is the last sampled value, used to detect NoChange. LstPnt is the last accepted pick,
    ''' from which the next offset is measured. PrcAct blocks a second rebuild while one is running.
    ''' </summary>
    Public JigPnt As Point3d
    Public CalVol As Boolean = False
    Public SurNam As String = ""

    '---Private---
    Private BldCls As PadBuilder
    Private PrcAct As Boolean = False
    Private MsgStr As String = ""
    Private LstPnt As New Point3d

#End Region

#Region "  New Methods  "

    '---Call---
    Public Function DragMe(ByRef BlkPnt As Point3d, ByRef UseCls As PadBuilder) As _
        PromptResult

        ' The pad's starting point seeds LstPnt, so the first sample moves the pad from there.
        LstPnt = BlkPnt
        BldCls = UseCls

        ' The tooltip handler is attached only for the length of the drag and is detached as soon
        ' as Drag returns.
        AddHandler SupExtEditor.ActEdt().PointMonitor, AddressOf CallBack
        Dim DraRes As PromptResult = SupExtEditor.ActEdt().Drag(Me)
        RemoveHandler SupExtEditor.ActEdt().PointMonitor, AddressOf CallBack

        Return DraRes

    End Function

    '---Monitor event---
    Private Sub CallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        If GenStrings.IsValid(MsgStr) Then e.AppendToolTipText(MsgStr)
    End Sub

    '---Execution---
    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus

        '---Get pnt---
        Dim JigOpt As New JigPromptPointOptions()
        JigOpt.Keywords.Add("+")
        JigOpt.Keywords.Add("-")
        JigOpt.UserInputControls = (UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted)
        JigOpt.Message = "DS> Drop Point:"
        Dim DraRes As PromptPointResult = JigPmt.AcquirePoint(JigOpt)

        '---Changed point---
        Dim PntVec As Vector3d = If(DraRes.Status = PromptStatus.OK, LstPnt.GetVectorTo(DraRes.Value), New Vector3d())

        If DraRes.Status = PromptStatus.Keyword Then
            Select Case DraRes.StringResult
                Case "+"
                    PntVec = New Vector3d(PntVec.X, PntVec.Y, PntVec.Z + 1.0)
                Case "-"
                    PntVec = New Vector3d(PntVec.X, PntVec.Y, PntVec.Z - 1.0)
            End Select
        End If

        ' A zero offset, such as the cursor resting on the last pick, skips the whole rebuild.
        If PntVec.IsZeroLength = False Then

            If PrcAct = False Then

                PrcAct = True

                MsgStr = "Calculating ..."
                BldCls.MovePadBase(PntVec)

                ' These points are taken after the move, so MinElv and MaxElv describe the pad's
                ' current position.
                Dim DrwPts As List(Of Point3d) = BldCls.GetPadBase
                Dim Extent As Extents3d = SupExtPoint3d.Extents(DrwPts)

                Using _
                Tr1 As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

                    ' The order matters: BuildVectors needs the lists that MovePadBase just
                    ' cleared, ProjectVectors reads its output, and BuildBoundary reads the
                    ' projected vectors.
                    BldCls.BuildVectors()
                    BldCls.ProjectVectors()
                    BldCls.BuildBoundary()

                    Tr1.Commit()

                End Using

                MsgStr = "" &
                "MinElv: " & Extent.MinPoint.Z.ToString("0.0") & vbNewLine & "MaxElv: " & _
                Extent.MaxPoint.Z.ToString("0.0")

                ' Volumes are added only when requested and when the pad outline is closed, and
                ' each key becomes its own tooltip line.
                If CalVol = True And SupExtPoint3d.IsClosed(DrwPts) = True Then

                    Dim VolDic As Dictionary(Of String, String) = BldCls.CalcVolumes()
                    For Each KeyPair As KeyValuePair(Of String, String) In VolDic
                        MsgStr &= IIf(GenStrings.IsValid(MsgStr), vbNewLine, "") & KeyPair.Key & ": " & _
                        KeyPair.Value
                    Next

                End If

                ' The status bar gets the same text on one line, with each line break replaced by
                ' three spaces.
                SupExtEditor.SetStatus(SupExtEditor.ActEdt(), MsgStr.Replace(vbNewLine, "   "))
                PrcAct = False

            End If

        End If

        ' This is updated on every picked point, so the next move is measured from this point.
        If DraRes.Status = PromptStatus.OK Then LstPnt = DraRes.Value

        ' A value equal to the last sample reports NoChange. Otherwise JigPnt is updated, and only
        ' an OK status maps to OK; every other status maps to Cancel.
        If DraRes.Value = JigPnt Then
            Return SamplerStatus.NoChange
        Else
            JigPnt = DraRes.Value
            If DraRes.Status = PromptStatus.OK Then
                Return SamplerStatus.OK
            Else
                Return SamplerStatus.Cancel
            End If
        End If

    End Function

    ''' <summary>
    ''' Draws the pad outline and boundary as chains of lines between consecutive points, closed
    ''' because both getters repeat the first point. It also draws one line per projected vector,
    ''' all in DrwCol.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal WldDrw As WorldDraw) As Boolean

        '---Load variables---
        Dim LayPnts As List(Of Point3d) = BldCls.GetPadBase
        Dim NewSegs As List(Of Segment) = BldCls.GetVectors
        Dim LayBndPnts As List(Of Point3d) = BldCls.GetBoundary()

        '---Draw pad---
        WldDrw.SubEntityTraits.Color = CShort(DrwCol)
        For PntInc As Integer = 0 To LayPnts.Count - 1
            If PntInc > 0 Then WldDrw.Geometry.WorldLine(LayPnts(PntInc - 1), LayPnts(PntInc))
        Next

        '---Draw segments---
        For SegInc As Integer = 0 To NewSegs.Count - 1
            WldDrw.Geometry.WorldLine(NewSegs(SegInc).BegPnt, NewSegs(SegInc).EndPnt)
        Next

        '---Draw boundary---
        For PntInc As Integer = 0 To LayBndPnts.Count - 1
            If PntInc > 0 Then WldDrw.Geometry.WorldLine(LayBndPnts(PntInc - 1), LayBndPnts(PntInc))
        Next

        Return True

    End Function

#End Region

End Class
