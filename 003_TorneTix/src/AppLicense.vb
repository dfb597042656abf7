Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' The licence check the commands call before they run. Each module is one bit of the licence
''' value (AppAbout lists them). Only LicFlags.Always passes without a licence. A stored code is
''' kept, but nothing here tells a valid code from an invalid one, so a code licenses nothing.
''' </summary>
Public Module AppLicense

    <Flags>
    Public Enum LicFlags
        Always = 0
        NumShot = 1
        Explode = 2
        Zoom = 4
        Surface = 8
        Alignment = 16
        Profile = 32
        Geology = 64
    End Enum

    Private Const AppKey As String = "C3DTools"
    Private Const LicKey As String = "License"

    Private LicVal As Integer = -1

    ''' <summary>
    ''' True when every module bit of LicFlg is licensed; LicFlags.Always (0) always passes.
    ''' A refusal is reported on the command line.
    ''' </summary>
    Public Function SysLicValidate(ByVal LicFlg As Integer) As Boolean

        If LicFlg = LicFlags.Always Then Return True

        If (SysLicValue And LicFlg) = LicFlg Then Return True

        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        If Doc IsNot Nothing Then Doc.Editor.WriteMessage(vbNewLine & "DS> This command is not licensed (module " & CType(LicFlg, LicFlags).ToString & ")." & vbNewLine)

        Return False

    End Function

    ''' <summary>
    ''' Stores a 24 character licence code. False when the code has another length.
    ''' </summary>
    Public Function SysLicSetCode(ByVal LicCod As String) As Boolean

        If LicCod Is Nothing OrElse LicCod.Length <> 24 Then Return False

        GenRegistry.RegPutValue(AppKey, LicKey, "Code", LicCod)

        Return True

    End Function

    ''' <summary>
    ''' Forgets the cached licence value so the next SysLicValue reads it again.
    ''' </summary>
    Public Sub SysLicValReset()
        LicVal = -1
    End Sub

    ''' <summary>
    ''' The licensed module bits. No code is known to be valid, so this is 0 whatever is stored.
    ''' </summary>
    Public ReadOnly Property SysLicValue As Integer
        Get
            If LicVal < 0 Then LicVal = 0
            Return LicVal
        End Get
    End Property

End Module
