' Stand-in for the host's .NET API (Autodesk.AutoCAD.PlottingServices): plot engines, plot info, the progress dialog. No real plot is made.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.StandIn

Namespace Autodesk.AutoCAD.PlottingServices

    Public Enum ProcessPlotState
        NotPlotting = 0
        ForegroundPlotting = 1
        BackgroundPlotting = 2
    End Enum

    Public Enum MatchingPolicy
        MatchDisabled = 1
        MatchEnabled = 2
        MatchEnabledCustom = 3
        MatchEnabledTmpCustom = 4
    End Enum

    Public Enum PlotMessageIndex
        DialogTitle = 0
        CancelJobButtonMessage = 1
        CancelSheetButtonMessage = 2
        SheetSetProgressCaption = 3
        SheetProgressCaption = 4
        Status = 5
        MessageCanceling = 6
        MessageCancelingCurrent = 7
    End Enum

    ''' <summary>What to plot: a layout and the settings that override its own.</summary>
    Public Class PlotInfo
        Public Property Layout As ObjectId
        Public Property OverrideSettings As PlotSettings
        Public ReadOnly Property ValidatedSettings As PlotSettings
        Public ReadOnly Property IsValidated As Boolean
        Friend Sub MarkValidated()
            ' ValidatedSettings becomes OverrideSettings as given, null when none were set,
            ' whereas AutoCAD's validator works the validated settings out from the layout's own
            ' settings and the overrides.
            _ValidatedSettings = OverrideSettings
            _IsValidated = True
        End Sub
    End Class

    Public Class PlotInfoValidator
        Public Property MediaMatchingPolicy As MatchingPolicy = MatchingPolicy.MatchDisabled
        ''' <summary>A plot info is valid when it names a layout.</summary>
        Public Sub Validate(ByVal Info As PlotInfo)
            ' Only a null layout id is rejected and MediaMatchingPolicy is ignored in this stub,
            ' while AutoCAD's validation also checks the settings against the plot device and
            ' matches media by that policy.
            If Info.Layout.IsNull Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "The plot info names no layout")
            Info.MarkValidated()
        End Sub
    End Class

    Public Class PlotPageInfo
        ''' <summary>
        ''' Nothing sets this, so it is always 0 here, whereas AutoCAD reports how many entities the
        ''' plotted page held.
        ''' </summary>
        Public ReadOnly Property EntityCount As Integer
    End Class

    Public NotInheritable Class PlotFactory
        Friend Shared Busy As PlotEngine
        ''' <summary>NotPlotting unless an engine is between BeginPlot and EndPlot.</summary>
        Public Shared ReadOnly Property ProcessPlotState As ProcessPlotState
            Get
                ' This stub never reports BackgroundPlotting, since it plots nothing in the
                ' background, unlike AutoCAD when background plotting is on.
                Return If(Busy Is Nothing, ProcessPlotState.NotPlotting, ProcessPlotState.ForegroundPlotting)
            End Get
        End Property
        Public Shared Function CreatePublishEngine() As PlotEngine
            Return New PlotEngine(False)
        End Function
        Public Shared Function CreatePreviewEngine(ByVal Flags As Integer) As PlotEngine
            ' Flags is ignored here, unlike AutoCAD, where it sets which buttons the preview
            ' engine offers.
            Return New PlotEngine(True)
        End Function
    End Class

    ''' <summary>
    ''' Runs the plot sequence (plot, document, page, graphics) and checks its order. A plot to file writes a placeholder at
    ''' EndDocument: a blank white image for raster formats (sized from "(W x HPixels)" in the settings' media name where given),
    ''' else a line of text saying no graphics were made.
    ''' </summary>
    Public Class PlotEngine
        Implements IDisposable
        Public ReadOnly Property IsPreview As Boolean
        Private State As String = "Idle"
        Private Info As PlotInfo
        Private ToFile As Boolean
        Private FileName As String = ""
        Private DocName As String = ""
        ''' <summary>Stand-in's own: the pages plotted by this engine.</summary>
        Public ReadOnly Property PagesPlotted As Integer

        Friend Sub New(ByVal Preview As Boolean)
            IsPreview = Preview
        End Sub

        Private Sub Expect(ByVal Wanted As String, ByVal NextState As String)
            If State <> Wanted Then Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "Plot sequence: expected state " & Wanted & ", in " & State)
            State = NextState
        End Sub

        Public Sub BeginPlot(ByVal Progress As PlotProgressDialog, ByVal Parameters As Object)
            If PlotFactory.Busy IsNot Nothing AndAlso PlotFactory.Busy IsNot Me Then Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "Another plot is in progress")
            Expect("Idle", "Plot")
            PlotFactory.Busy = Me
        End Sub

        Public Sub BeginDocument(ByVal PlotInfo As PlotInfo, ByVal DocumentName As String, ByVal Parameters As Object, ByVal Copies As Integer, ByVal PlotToFile As Boolean, ByVal FileName As String)
            Expect("Plot", "Document")
            Info = PlotInfo : DocName = DocumentName : ToFile = PlotToFile : Me.FileName = If(FileName, "")
        End Sub

        Public Sub BeginPage(ByVal PageInfo As PlotPageInfo, ByVal PlotInfo As PlotInfo, ByVal LastPage As Boolean, ByVal Parameters As Object)
            Expect("Document", "Page")
        End Sub

        Public Sub BeginGenerateGraphics(ByVal Parameters As Object)
            Expect("Page", "Graphics")
        End Sub

        Public Sub EndGenerateGraphics(ByVal Parameters As Object)
            Expect("Graphics", "PageDone")
        End Sub

        Public Sub EndPage(ByVal Parameters As Object)
            Expect("PageDone", "Document")
            _PagesPlotted += 1
        End Sub

        Public Sub EndDocument(ByVal Parameters As Object)
            Expect("Document", "Plot")
            If ToFile AndAlso Not IsPreview AndAlso FileName <> "" Then WritePlaceholder()
        End Sub

        Public Sub EndPlot(ByVal Parameters As Object)
            Expect("Plot", "Idle")
            If PlotFactory.Busy Is Me Then PlotFactory.Busy = Nothing
        End Sub

        Private Sub WritePlaceholder()
            Dim Dir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(FileName))
            If Not IO.Directory.Exists(Dir) Then Throw New IO.DirectoryNotFoundException(Dir)
            Dim Fmt As Drawing.Imaging.ImageFormat = Nothing
            Select Case IO.Path.GetExtension(FileName).ToLowerInvariant()
                Case ".png" : Fmt = Drawing.Imaging.ImageFormat.Png
                Case ".jpg", ".jpeg" : Fmt = Drawing.Imaging.ImageFormat.Jpeg
                Case ".bmp" : Fmt = Drawing.Imaging.ImageFormat.Bmp
                Case ".tif", ".tiff" : Fmt = Drawing.Imaging.ImageFormat.Tiff
                Case ".gif" : Fmt = Drawing.Imaging.ImageFormat.Gif
            End Select
            If Fmt Is Nothing Then
                IO.File.WriteAllText(FileName, "Plot of " & DocName & ": stand-in plot, no graphics." & vbLf)
                HostIO.Write("[Plot] " & FileName & vbLf)
                Return
            End If
            Dim Wid As Integer = 1, Hgt As Integer = 1
            Dim Media As String = If(Info Is Nothing OrElse Info.OverrideSettings Is Nothing, "", Info.OverrideSettings.CanonicalMediaName)
            Dim M As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(If(Media, ""), "\(\s*([\d.]+)\s*x\s*([\d.]+)\s*Pixels\s*\)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If M.Success Then
                Wid = Math.Max(1, CInt(Double.Parse(M.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)))
                Hgt = Math.Max(1, CInt(Double.Parse(M.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)))
            End If
            Using Bmp As New Drawing.Bitmap(Wid, Hgt)
                Using G As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp)
                    G.Clear(Drawing.Color.White)
                End Using
                Bmp.Save(FileName, Fmt)
            End Using
            HostIO.Write("[Plot] " & FileName & " (" & Wid & " x " & Hgt & " pixels, blank)" & vbLf)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If PlotFactory.Busy Is Me Then PlotFactory.Busy = Nothing
            State = "Disposed"
        End Sub
    End Class

    ''' <summary>The plot progress dialog: keeps its texts, ranges and positions; shows nothing.</summary>
    Public Class PlotProgressDialog
        Implements IDisposable
        Private ReadOnly Messages As New Dictionary(Of PlotMessageIndex, String)
        Public ReadOnly Property IsPreview As Boolean
        Public ReadOnly Property NumberOfSheets As Integer
        Public ReadOnly Property ShowCancelSheetButton As Boolean
        Public Property LowerPlotProgressRange As Integer
        Public Property UpperPlotProgressRange As Integer
        Public Property PlotProgressPos As Integer
        Public Property LowerSheetProgressRange As Integer
        Public Property UpperSheetProgressRange As Integer
        Public Property SheetProgressPos As Integer
        Public Property IsVisible As Boolean
        ''' <summary>
        ''' Nothing here sets either cancel flag, so both stay False, whereas in AutoCAD they turn
        ''' True when the user cancels the job or the sheet.
        ''' </summary>
        Public ReadOnly Property IsPlotCancelled As Boolean
        Public ReadOnly Property IsSheetCancelled As Boolean
        ''' <summary>Stand-in's own: the calls made on the dialog, in order (OnBeginPlot, OnBeginSheet …).</summary>
        Public ReadOnly Property Steps As New List(Of String)

        Public Sub New(ByVal IsPreview As Boolean, ByVal NumberOfSheets As Integer, ByVal ShowCancelSheetButton As Boolean)
            Me.IsPreview = IsPreview : Me.NumberOfSheets = NumberOfSheets : Me.ShowCancelSheetButton = ShowCancelSheetButton
        End Sub

        Public Property PlotMsgString(ByVal Index As PlotMessageIndex) As String
            Get
                Dim S As String = Nothing
                Return If(Messages.TryGetValue(Index, S), S, "")
            End Get
            Set(ByVal Value As String)
                Messages(Index) = Value
            End Set
        End Property

        Public Sub OnBeginPlot()
            Steps.Add("OnBeginPlot")
        End Sub
        Public Sub OnEndPlot()
            Steps.Add("OnEndPlot")
        End Sub
        Public Sub OnBeginSheet()
            Steps.Add("OnBeginSheet")
        End Sub
        Public Sub OnEndSheet()
            Steps.Add("OnEndSheet")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            IsVisible = False
        End Sub
    End Class

End Namespace
