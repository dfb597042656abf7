' Declares editor-side types for SupExtEditor: the DrawType enumeration of transient drawing
' kinds, and PntLabType, which pairs a label's point with its object id and text and is what
' parcel conversion matches against polylines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp

Partial Module SupExtEditor

    Public Enum DrawType
        Arrow
        CirArrow
        CirBrush
        CirPoint
        Curve
        Dot
        Line
        Lines
        Pointer
        Report
    End Enum

    ''' <summary>
    ''' Two values are equal only when location, id and text all match, which List.Remove relies on;
    ''' the hash XORs the same three.
    ''' </summary>
    Structure PntLabType
        Dim PntLoc As Point3d
        Dim LabOid As ObjectId
        Dim LabStr As String
        Public Overloads Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is PntLabType AndAlso Equals(CType(obj, PntLabType))
        End Function
        Public Overloads Function Equals(ByVal other As PntLabType) As Boolean
            Return LabOid.Equals(other.LabOid) And LabStr.Equals(other.LabStr) And PntLoc.Equals(other.PntLoc)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return LabOid.GetHashCode() Xor LabStr.GetHashCode() Xor PntLoc.GetHashCode()
        End Function
        Sub New(ByVal PntLocPar As Point3d, ByVal LabOidPar As ObjectId, ByVal LabStrPar As String)
            PntLoc = PntLocPar
            LabOid = LabOidPar
            LabStr = LabStrPar
        End Sub
    End Structure
    Private PntLabLst As List(Of PntLabType)
    Private LastDebug As Date

End Module
