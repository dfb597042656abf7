' Stand-in for the host's ActiveX objects (AcadApplication, AcadDocument, menus, preferences) that the code calls late-bound through Object.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn

Namespace Autodesk.AutoCAD.Interop

    ''' <summary>The application object: documents, menus, preferences, zooms of the active view and the interface objects of add-ons.</summary>
    Public Class AcadApplication
        Public ReadOnly Property Documents As New AcadDocuments
        Public ReadOnly Property MenuGroups As New AcadMenuGroups
        Public ReadOnly Property Preferences As New AcadPreferences
        ''' <summary>Stand-in's own: the makers of the add-on applications' ActiveX objects by ProgID (a stand-in part registers its own).</summary>
        Public Shared ReadOnly InterfaceObjects As New Dictionary(Of String, Func(Of Object))(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Views As New Stack(Of KeyValuePair(Of Point3d, Double))

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
                Return If(Doc Is Nothing, Nothing, New AcadDocument(Doc))
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return "AutoCAD"
            End Get
        End Property

        Public ReadOnly Property Version As String
            Get
                Return Application.Version.ToString()
            End Get
        End Property

        ''' <summary>An add-on's ActiveX application by ProgID; fails as the host does where no such add-on is registered.</summary>
        Public Function GetInterfaceObject(ByVal ProgId As String) As Object
            Dim Maker As Func(Of Object) = Nothing
            If InterfaceObjects.TryGetValue(ProgId, Maker) Then Return Maker()
            Throw New System.Runtime.InteropServices.COMException("Problem in loading application " & ProgId, -2147221005)
        End Function

        ' Zooms move the view (VIEWCTR, VIEWSIZE); nothing is drawn.
        Private Sub SetView(ByVal Center As Point3d, ByVal Height As Double)
            Views.Push(New KeyValuePair(Of Point3d, Double)(CType(Application.GetSystemVariable("VIEWCTR"), Point3d), CDbl(Application.GetSystemVariable("VIEWSIZE"))))
            Application.SetSystemVariable("VIEWCTR", Center)
            Application.SetSystemVariable("VIEWSIZE", Height)
        End Sub

        ''' <summary>The view height that shows a box of the given width and height in the screen's proportions.</summary>
        Private Shared Function FitHeight(ByVal Width As Double, ByVal Height As Double) As Double
            Dim Scr As Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Point2d)
            Dim Fit As Double = Math.Max(Height, Width * Scr.Y / Scr.X)
            Return If(Fit > 0, Fit, CDbl(Application.GetSystemVariable("VIEWSIZE")))
        End Function

        Public Sub ZoomWindow(ByVal LowerLeft As Object, ByVal UpperRight As Object)
            Dim A As Double() = CType(LowerLeft, Double()), B As Double() = CType(UpperRight, Double())
            SetView(New Point3d((A(0) + B(0)) / 2, (A(1) + B(1)) / 2, 0), FitHeight(Math.Abs(B(0) - A(0)), Math.Abs(B(1) - A(1))))
        End Sub

        Public Sub ZoomCenter(ByVal Center As Object, ByVal Magnify As Double)
            Dim C As Double() = CType(Center, Double())
            SetView(New Point3d(C(0), C(1), 0), Magnify)
        End Sub

        ''' <summary>Fits the view to the extents of the model-space entities (an empty drawing keeps the view).</summary>
        Public Sub ZoomExtents()
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then Return
            Dim Ext As New Extents3d()
            Dim Any As Boolean = False
            Dim Ms As BlockTableRecord = CType(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database).GetObject(OpenMode.ForRead), BlockTableRecord)
            For Each Id As ObjectId In Ms
                Try
                    Dim E As Extents3d = CType(Id.GetObject(OpenMode.ForRead), Entity).GeometricExtents
                    Ext.AddPoint(E.MinPoint) : Ext.AddPoint(E.MaxPoint) : Any = True
                Catch Ex As Runtime.Exception
                    ' an entity without geometry adds nothing
                End Try
            Next
            If Not Any Then Return
            SetView(New Point3d((Ext.MinPoint.X + Ext.MaxPoint.X) / 2, (Ext.MinPoint.Y + Ext.MaxPoint.Y) / 2, 0), FitHeight(Ext.MaxPoint.X - Ext.MinPoint.X, Ext.MaxPoint.Y - Ext.MinPoint.Y))
        End Sub

        Public Sub ZoomAll()
            ZoomExtents()
        End Sub

        Public Sub ZoomPrevious()
            If Views.Count = 0 Then Return
            Dim V As KeyValuePair(Of Point3d, Double) = Views.Pop()
            Application.SetSystemVariable("VIEWCTR", V.Key)
            Application.SetSystemVariable("VIEWSIZE", V.Value)
        End Sub

        Public Sub Update()
        End Sub
    End Class

    ''' <summary>The open documents of the application.</summary>
    Public Class AcadDocuments
        Implements IEnumerable

        Public ReadOnly Property Count As Integer
            Get
                Return Application.DocumentManager.Count
            End Get
        End Property

        ''' <summary>A document by index or by name (file name or full path, case-insensitive).</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As AcadDocument
            Get
                Dim Docs As List(Of Document) = Application.DocumentManager.ToList()
                If TypeOf Index Is String Then
                    Dim Key As String = CStr(Index)
                    Dim Doc As Document = Docs.FirstOrDefault(Function(D) String.Equals(D.Name, Key, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(IO.Path.GetFileName(D.Name), Key, StringComparison.OrdinalIgnoreCase))
                    If Doc Is Nothing Then Throw New ArgumentException("No open document " & Key)
                    Return New AcadDocument(Doc)
                End If
                Return New AcadDocument(Docs(CInt(Index)))
            End Get
        End Property

        Public Function Open(ByVal Name As String, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Password As Object = Nothing) As AcadDocument
            Return New AcadDocument(Application.DocumentManager.Open(Name))
        End Function

        Public Function Add(Optional ByVal TemplateName As Object = Nothing) As AcadDocument
            Return New AcadDocument(Application.DocumentManager.Add(If(TemplateName Is Nothing, "", CStr(TemplateName))))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Application.DocumentManager.Select(Function(D) New AcadDocument(D)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A document's ActiveX object: a view on the document; SendCommand runs through the host's command line.</summary>
    Public Class AcadDocument
        Public ReadOnly Property Document As Document

        Friend Sub New(ByVal Doc As Document)
            Document = Doc
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Document.Name)
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(IO.Path.IsPathRooted(Document.Name), Document.Name, "")
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(IO.Path.IsPathRooted(Document.Name), IO.Path.GetDirectoryName(Document.Name), "")
            End Get
        End Property

        Public Function GetVariable(ByVal Name As String) As Object
            Return Application.GetSystemVariable(Name)
        End Function

        Public Sub SetVariable(ByVal Name As String, ByVal Value As Object)
            Application.SetSystemVariable(Name, Value)
        End Sub

        ''' <summary>Runs the text as typed at the command line (space or line end = Enter), at once when no command is running.</summary>
        Public Sub SendCommand(ByVal Command As String)
            CommandRunner.Queue(Document, Command)
            If CommandRunner.Running Is Nothing Then CommandRunner.RunPending()
        End Sub

        ''' <summary>Saves the drawing to its file.</summary>
        Public Sub Save()
            If Not IO.Path.IsPathRooted(Document.Name) Then Throw New InvalidOperationException("The drawing has no file name yet: use SaveAs")
            Document.Database.SaveAs(Document.Name, DwgVersion.Current)
        End Sub

        Public Sub SaveAs(ByVal FullFileName As String, Optional ByVal SaveAsType As Object = Nothing, Optional ByVal SecurityParams As Object = Nothing)
            Document.Database.SaveAs(FullFileName, DwgVersion.Current)
            Document.Name = FullFileName
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal FileName As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                Document.CloseAndSave(If(FileName Is Nothing, Document.Name, CStr(FileName)))
            Else
                Document.CloseAndDiscard()
            End If
        End Sub

        ''' <summary>Erases the layers and linetypes no entity uses and the block definitions no block reference uses (the fixed ones stay).</summary>
        Public Sub PurgeAll()
            Dim Db As Database = Document.Database
            Dim Used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"0", "Defpoints", "Standard", "Continuous", "ByLayer", "ByBlock"}
            Dim UsedBlocks As New HashSet(Of ObjectId)
            For Each Obj As DBObject In Db.AllObjects()
                Dim Ent As Entity = TryCast(Obj, Entity)
                If Ent Is Nothing OrElse Ent.IsErased Then Continue For
                Used.Add(Ent.Layer) : Used.Add(Ent.Linetype)
                ' a block reference names its definition by the host's property BlockTableRecord
                Dim Pi As Reflection.PropertyInfo = Obj.GetType().GetProperty("BlockTableRecord", GetType(ObjectId))
                If Pi IsNot Nothing Then UsedBlocks.Add(CType(Pi.GetValue(Obj), ObjectId))
            Next
            Used.Add(CStr(Application.GetSystemVariable("CLAYER")))
            For Each TableId As ObjectId In {Db.LayerTableId, Db.LinetypeTableId, Db.BlockTableId}
                Dim Table As SymbolTable = CType(TableId.GetObject(OpenMode.ForRead), SymbolTable)
                For Each RecId As ObjectId In Table
                    Dim Rec As SymbolTableRecord = CType(RecId.GetObject(OpenMode.ForRead), SymbolTableRecord)
                    If Rec.Name.StartsWith("*") OrElse RecId = Db.Clayer Then Continue For
                    If TypeOf Rec Is BlockTableRecord Then
                        If UsedBlocks.Contains(RecId) Then Continue For
                    ElseIf Used.Contains(Rec.Name) Then
                        Continue For
                    End If
                    Rec.UpgradeOpen()
                    Rec.Erase()
                Next
            Next
        End Sub

        Public Sub Regen(ByVal WhichViewports As Integer)
        End Sub
    End Class

    ''' <summary>The loaded menu groups (partial customisation files); the stand-in keeps their names and menus, shows nothing.</summary>
    Public Class AcadMenuGroups
        Implements IEnumerable
        Private ReadOnly Groups As New List(Of AcadMenuGroup)

        Public ReadOnly Property Count As Integer
            Get
                Return Groups.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As AcadMenuGroup
            Get
                If TypeOf Index Is String Then Return Groups.First(Function(G) String.Equals(G.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return Groups(CInt(Index))
            End Get
        End Property

        ''' <summary>Loads a menu file: the group takes the file's base name.</summary>
        Public Function Load(ByVal MenuFileName As String, Optional ByVal BaseMenu As Object = Nothing) As AcadMenuGroup
            If Not IO.File.Exists(MenuFileName) Then Throw New System.Runtime.InteropServices.COMException("Menu file not found: " & MenuFileName)
            Dim Grp As New AcadMenuGroup(Me, IO.Path.GetFileNameWithoutExtension(MenuFileName), MenuFileName)
            Groups.Add(Grp)
            Application.LoadedMenus.Add(MenuFileName)
            Return Grp
        End Function

        Friend Sub Remove(ByVal Grp As AcadMenuGroup)
            Groups.Remove(Grp)
            Application.LoadedMenus.Remove(Grp.MenuFileName)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Groups.ToList().GetEnumerator()
        End Function
    End Class

    Public Class AcadMenuGroup
        Private ReadOnly Owner As AcadMenuGroups
        Public ReadOnly Property Name As String
        Public ReadOnly Property MenuFileName As String
        Public ReadOnly Property Menus As New AcadPopupMenus

        Friend Sub New(ByVal Owner As AcadMenuGroups, ByVal Name As String, ByVal FileName As String)
            Me.Owner = Owner : Me.Name = Name : MenuFileName = FileName
        End Sub

        Public Sub Unload()
            Owner.Remove(Me)
        End Sub
    End Class

    ''' <summary>The pull-down menus of a menu group (the stand-in reads none from the file).</summary>
    Public Class AcadPopupMenus
        Inherits List(Of AcadPopupMenu)
    End Class

    Public Class AcadPopupMenu
        Public Property Name As String = ""
        Public Property OnMenuBar As Boolean
        Public Sub InsertInMenuBar(ByVal Index As Object)
            OnMenuBar = True
        End Sub
        Public Sub RemoveFromMenuBar()
            OnMenuBar = False
        End Sub
    End Class

    ''' <summary>The OPTIONS settings the code reads and writes.</summary>
    Public Class AcadPreferences
        Public ReadOnly Property Display As New AcadPreferencesDisplay
        Public ReadOnly Property Files As New AcadPreferencesFiles
    End Class

    Public Class AcadPreferencesDisplay
        ''' <summary>The model-space background as an OLE colour (the host's default: 33,40,48).</summary>
        Public Property GraphicsWinModelBackgrndColor As UInteger = CUInt(System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.FromArgb(33, 40, 48)))
        Public Property GraphicsWinLayoutBackgrndColor As UInteger = CUInt(System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White))
    End Class

    Public Class AcadPreferencesFiles
        ''' <summary>The support file search path, folders separated by ';'.</summary>
        Public Property SupportPath As String = ""
    End Class

End Namespace
