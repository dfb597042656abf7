' Stand-in for the host's .NET API: LispDataType as the code also names it, under Autodesk.AutoCAD.DatabaseServices.
Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' The code names the LISP data types both as Runtime.LispDataType and as DatabaseServices.LispDataType. Declared in a module,
    ''' this copy is found only where no imported namespace has the name itself, so files importing both namespaces keep
    ''' Runtime.LispDataType. Same values; both widen to a TypedValue's type code.
    ''' </summary>
    Public Module LispDataTypes
        Public Enum LispDataType
            None = 5000
            [Double] = 5001
            Point2d = 5002
            Int16 = 5003
            Angle = 5004
            Text = 5005
            ObjectId = 5006
            SelectionSet = 5007
            Orientation = 5008
            Point3d = 5009
            Int32 = 5010
            Void = 5014
            ListBegin = 5016
            ListEnd = 5017
            DottedPair = 5018
            Nil = 5019
            T_atom = 5021
        End Enum
    End Module

End Namespace
