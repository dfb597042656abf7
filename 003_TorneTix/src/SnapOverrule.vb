' An AutoCAD object-snap overrule subclass with no overridden members, so its behavior is that of
' the base class.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class SnapOverrule
    Inherits OsnapOverrule


End Class
