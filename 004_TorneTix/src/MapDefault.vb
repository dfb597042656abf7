' Exposes the program's persistent settings as shared properties, where each getter calls
' RegGetValue and each setter calls RegPutValue with the application name "C3DTools", a section
' name and a key. Nothing is cached, so every read goes back to RegGetValue and sees whatever the
' last setter wrote; the literal in each getter is only the default argument. Setters do no range
' or format checks, so any value the property type allows is stored as given. Regions and sections
' do not line up one to one, so when adding a setting, copy the section string from the code
' rather than inferring it from the region. GenWebFol creates folders as well as storing a value,
' PntDecTol also updates AppSupport.AppPntDec, and LblLinBlk and LblLinVis compute their defaults
' from the active editor.
Imports System.IO
Imports DotNetSupp.GenRegistry
''' <summary>
''' Holds no instance state: every member is Shared and hits the storage helpers on each access, so
''' reading a property in a loop repeats the lookup each time.
''' </summary>
Public NotInheritable Class MapDefault

#Region "IMGDEDCalout"
    ''' <summary>
    ''' The station and offset templates and the station format are stored in section AppGenSet,
    ''' although this region is named for callouts; only AliLeaFmt below uses AppAliSet.
    ''' </summary>
    Public Shared Property AliOfsTpl() As String
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "OfsTpl", "[OF]L/R")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "OfsTpl", value)
        End Set
    End Property
    Public Shared Property AliStaFmt() As String
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "StaFmt", "0+00.00")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "StaFmt", value)
        End Set
    End Property
    Public Shared Property AliStaTpl() As String
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "StaTpl", "[ST]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "StaTpl", value)
        End Set
    End Property
    ''' <summary>
    ''' Stored under key SymFmt in AppAliSet rather than a key named after the property, so renaming
    ''' either string would leave values already saved under the old key unread.
    ''' </summary>
    Public Shared Property AliLeaFmt() As String
        Get
            Return RegGetValue("C3DTools", "AppAliSet", "SymFmt", "[ST,2]\P[OF,2]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppAliSet", "SymFmt", value)
        End Set
    End Property
#End Region

#Region "IMGDEDDisplay"
    ''' <summary>
    ''' The four display flags share section AppGenSet but have mixed defaults: False, True, True,
    ''' False in the order they appear. When adding a flag by copying a neighbour, check its
    ''' default.
    ''' </summary>
    Public Shared Property DisDwgWrn() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "DwgWrn", False)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppGenSet", "DwgWrn", value)
        End Set
    End Property
    Public Shared Property DisFldOff() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "FldOff", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppGenSet", "FldOff", value)
        End Set
    End Property
    Public Shared Property DisGlyTog() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "GlyTog", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppGenSet", "GlyTog", value)
        End Set
    End Property
    Public Shared Property DisPlnLtp() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "PlnLtp", False)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppGenSet", "PlnLtp", value)
        End Set
    End Property
#End Region

#Region "IMGDEDCommon"
    Public Shared Property GenBrgSpc() As String
        Get
            ' The default is a single space, not an empty string, so code that trims this value
            ' would change the default result.
            Return RegGetValue("C3DTools", "AppGenSet", "BrgSpc", " ")

        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "BrgSpc", value)
        End Set
    End Property
    Public Shared Property GenDatFol() As String
        Get
            ' DirectoryPath has no trailing separator, so the literal supplies the backslash.
            ' Unlike GenWebFol, this getter does not create the folder, and callers must handle a
            ' path that does not exist yet.
            Return RegGetValue("C3DTools", "AppGenSet", "DatFol", My.Application.Info.DirectoryPath & "\Data")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "DatFol", value)
        End Set
    End Property
    Public Shared Property GenDynUpd() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "DynUpd", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppGenSet", "DynUpd", value)
        End Set
    End Property
    Public Shared Property GenMidOrd() As Double
        Get
            ' The literal 0.05 is a Double, matching the property type, so the default needs no
            ' conversion.
            Return RegGetValue("C3DTools", "AppGenSet", "MidOrd", 0.05)
        End Get
        Set(value As Double)
            RegPutValue("C3DTools", "AppGenSet", "MidOrd", value)
        End Set
    End Property
    Public Shared Property GenPntFol() As String
        Get
            ' The same pattern as GenDatFol, with the "\Points" subfolder under the application
            ' directory as the default and no folder creation.
            Return RegGetValue("C3DTools", "AppGenSet", "PntFol", My.Application.Info.DirectoryPath & "\Points")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "PntFol", value)
        End Set
    End Property
    Public Shared Property GenSymFol() As String
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "SymFol", My.Application.Info.DirectoryPath & "\Symbols")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "SymFol", value)
        End Set
    End Property
    Public Shared Property GenUseAzi() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "UseAzi", False)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppGenSet", "UseAzi", value)
        End Set
    End Property
    Public Shared Property GenWebFol() As String
        Get
            ' Path.GetTempPath returns a path ending in a separator, so appending the name
            ' directly yields a "Web Map Cache" subfolder inside the temp folder.
            Dim l_prevfol As String = Path.GetTempPath() & "Web Map Cache"
            Dim l_cacfol As String = RegGetValue("C3DTools", "AppGenSet", "WebFol", l_prevfol)
            ' Reading has a side effect: the stored or default folder is created if it is missing,
            ' so callers can write cache files at once. A stored path that cannot be created makes
            ' this getter throw instead of returning.
            If Not Directory.Exists(l_cacfol) Then Directory.CreateDirectory(l_cacfol)
            Return l_cacfol
        End Get
        Set(value As String)
            ' The folder is created before RegPutValue. If CreateDirectory rejects the value (for
            ' example an empty string, bad characters or no permission), it throws, and this
            ' setter stores nothing.
            If Not Directory.Exists(value) Then Directory.CreateDirectory(value)
            RegPutValue("C3DTools", "AppGenSet", "WebFol", value)
        End Set
    End Property

#End Region

#Region "IMGDEDGeodatabase"
    ''' <summary>
    ''' The borehole block name, layer name, scale and tag all live in section AppGeoSet, separate
    ''' from the general settings.
    ''' </summary>
    Public Shared Property GeoBorBlk() As String
        Get
            Return RegGetValue("C3DTools", "AppGeoSet", "BorBlk", "BOREHOLE")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGeoSet", "BorBlk", value)
        End Set
    End Property
    Public Shared Property GeoBorLay() As String
        Get
            Return RegGetValue("C3DTools", "AppGeoSet", "BorLay", "Boreholes")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGeoSet", "BorLay", value)
        End Set
    End Property
    Public Shared Property GeoBorScl() As Single
        Get
            ' The literal 200.0 is a Double while the property is Single, so the returned value is
            ' narrowed on the way out. Stored values outside the Single range would fail here, not
            ' in the setter.
            Return RegGetValue("C3DTools", "AppGeoSet", "BorScl", 200.0)
        End Get
        Set(value As Single)
            RegPutValue("C3DTools", "AppGeoSet", "BorScl", value)
        End Set
    End Property
    Public Shared Property GeoBorTag() As String
        Get
            Return RegGetValue("C3DTools", "AppGeoSet", "BorTag", "NAME")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGeoSet", "BorTag", value)
        End Set
    End Property

    Public Shared Property GeoCstFil() As String
        Get
            ' The default is an empty string, so callers reading this before anything is set get
            ' no file name and must test for that themselves.
            Return RegGetValue("C3DTools", "AppGeoSet", "CstFil", "")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGeoSet", "CstFil", value)
        End Set
    End Property
#End Region

#Region "IMGDEDHTML"
    ''' <summary>
    ''' The HTML colours and font are kept in AppGenSet, not a section of their own. The defaults
    ''' are "#" followed by six hex digits, but the setter accepts any text.
    ''' </summary>
    Public Shared Property HtmBakCol() As String
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "HtmBak", "#323232")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "HtmBak", value)
        End Set
    End Property
    Public Shared Property HtmBdrCol() As String
        Get
            ' The key is "HtmBdc", not one spelled like the property, and HtmFntSiz below uses
            ' "HtmSiz". Search by key string when tracing stored values.
            Return RegGetValue("C3DTools", "AppGenSet", "HtmBdc", "#FFFFFF")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "HtmBdc", value)
        End Set
    End Property
    Public Shared Property HtmForCol() As String
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "HtmFor", "#FFFFFF")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "HtmFor", value)
        End Set
    End Property

    Public Shared Property HtmFntNam() As String
        Get
            Return RegGetValue("C3DTools", "AppGenSet", "HtmFnt", "Arial")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "HtmFnt", value)
        End Set
    End Property

    Public Shared Property HtmFntSiz() As String
        Get
            ' The font size is kept as a string ("2" by default), so callers convert it themselves
            ' and no numeric check happens here.
            Return RegGetValue("C3DTools", "AppGenSet", "HtmSiz", "2")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppGenSet", "HtmSiz", value)
        End Set
    End Property
#End Region

#Region "IMGDEDLabel"
    Public Shared Property LblAreTpl() As String
        Get
            ' The key is passed through SupExtUnits.InsUniNam on both read and write. The two
            ' calls must stay identical, or the getter and setter would address different keys and
            ' a saved value would never be read back.
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("AreTpl"), "[AC,2] Sq.Ft.\P[AA,3] Acres")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("AreTpl"), value)
        End Set
    End Property
    Public Shared Property LblCrvTop() As String
        Get
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("CrvTop"), "L=[AL,2] D=[DA,2]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("CrvTop"), value)
        End Set
    End Property
    Public Shared Property LblCrvBot() As String
        Get
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("CrvBot"), "R=[RL,2] C=[CL,2]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("CrvBot"), value)
        End Set
    End Property

    Public Shared Property LblCrvSpc() As String
        Get
            ' Unlike the label keys around it, "CrvSpc" is used as given, without InsUniNam.
            ' Whatever InsUniNam adds to the other keys does not apply to this one, and one stored
            ' value serves every case.
            Return RegGetValue("C3DTools", "AppLabSet", "CrvSpc", "1.5")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", "CrvSpc", value)
        End Set
    End Property
    Public Shared Property LblCrvMin() As String
        Get
            ' This threshold is a string ("50.0" by default), not a number. Callers must parse it,
            ' and an unparsable stored value will only fail where it is parsed.
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("CrvMin"), "50.0")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("CrvMin"), value)
        End Set
    End Property

    Public Shared Property LblLinBlk() As String
        Get
            ' IIf evaluates all its arguments before RegGetValue runs, so SupExtEditor.ActEdt and
            ' ProductName are called on every read, even when a value is already stored. The
            ' upper-cased product name selects "LabLinDyn" on a match and "LabLinStd" otherwise,
            ' and the Object that IIf returns is converted to String on return.
            Return RegGetValue("C3DTools", "AppLabSet", "LinBlk", IIf(SupExtEditor.ProductName(SupExtEditor.ActEdt()).ToUpper() = "AUTOCAD", "LabLinDyn", "LabLinStd"))
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", "LinBlk", value)
        End Set
    End Property
    Public Shared Property LblLinVis() As String
        Get
            ' This default follows the same editor test as LblLinBlk: "None" when the product name
            ' matches and an empty string when it does not. It carries the same need for an active
            ' editor on each read.
            Return RegGetValue("C3DTools", "AppLabSet", "LinVis", IIf(SupExtEditor.ProductName(SupExtEditor.ActEdt()).ToUpper() = "AUTOCAD", "None", ""))
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", "LinVis", value)
        End Set
    End Property
    Public Shared Property LblLinTop() As String
        Get
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LinTop"), "[BR,0]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LinTop"), value)
        End Set
    End Property
    Public Shared Property LblLinBot() As String
        Get
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LinBot"), "[HD,2]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LinBot"), value)
        End Set
    End Property
    Public Shared Property LblLinMin() As String
        Get
            ' The line-label minimum is a unit-dependent key holding a string ("40.0" by default),
            ' parsed by callers like LblCrvMin.
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LinMin"), "40.0")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LinMin"), value)
        End Set
    End Property

    Public Shared Property LblLeaCrd() As String
        Get
            ' The leader templates use the same InsUniNam-adjusted keys as the other labels. The
            ' bracketed tokens and "\P" in the defaults are passed through unchanged, and the text
            ' is not parsed here.
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LeaCrd"), "N:[NC,2]\PE:[EC,2]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LeaCrd"), value)
        End Set
    End Property
    Public Shared Property LblLeaCrv() As String
        Get
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LeaCrv"), "R=[RL,2]\PL=[AL,2]\PD=[DA,0]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LeaCrv"), value)
        End Set
    End Property
    Public Shared Property LblLeaLin() As String
        Get
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LeaLin"), "[BR,0]\P[HD,2]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("LeaLin"), value)
        End Set
    End Property

    Public Shared Property LblSizUpd() As Boolean
        Get
            ' The key "SizUpd" also appears in AppPntSet for PntSizUpd. Because the sections
            ' differ, the label and point flags are stored separately and can disagree.
            Return RegGetValue("C3DTools", "AppLabSet", "SizUpd", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppLabSet", "SizUpd", value)
        End Set
    End Property

    Public Shared Property LblSlpTpl() As String
        Get
            Return RegGetValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("SlpTpl"), "[PG,1]%\P[SD,2]")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppLabSet", SupExtUnits.InsUniNam("SlpTpl"), value)
        End Set
    End Property
    Public Shared Property LblTxtOri() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppLabSet", "TxtOri", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppLabSet", "TxtOri", value)
        End Set
    End Property
#End Region

#Region "IMGDEDParcel"
    Public Shared Property ParIncExt() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppParSet", "IncExt", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppParSet", "IncExt", value)
        End Set
    End Property

#End Region

#Region "IMGDEDPoint"

    Public Shared Property PntAttNam() As String
        Get
            ' The default is a comma-separated list of candidate attribute tags, and the
            ' description and elevation lists below follow the same form. The setter stores the
            ' text as given, so separators and spacing are up to the caller.
            Return RegGetValue("C3DTools", "AppPntSet", "AttNam", "POINT,PN,PNTNUM,PNTNO,PT#")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppPntSet", "AttNam", value)
        End Set
    End Property
    Public Shared Property PntAttDes() As String
        Get
            Return RegGetValue("C3DTools", "AppPntSet", "AttDes", "DESCRIPTION,DESC,DESC2,PNTDES,PD")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppPntSet", "AttDes", value)
        End Set
    End Property
    Public Shared Property PntAttElv() As String
        Get
            Return RegGetValue("C3DTools", "AppPntSet", "AttElv", "ELEVATION,ELEV,ELEV2,PNTELV,ZC")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppPntSet", "AttElv", value)
        End Set
    End Property

    Public Shared Property PntDecTol() As Integer
        Get
            ' The decimal tolerance lives in AppGenSet, not AppPntSet like the other point
            ' settings, and its default is 6.
            Return RegGetValue("C3DTools", "AppGenSet", "DecTol", 6)
        End Get
        Set(value As Integer)
            RegPutValue("C3DTools", "AppGenSet", "DecTol", value)
            ' The value is stored first and then copied to AppSupport.AppPntDec so that the
            ' in-memory copy matches. The getter does not refresh that copy, so changes made
            ' through RegPutValue elsewhere are not reflected in AppPntDec.
            AppSupport.AppPntDec = value
        End Set
    End Property

    Public Shared Property PntPmtDes() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppPntSet", "PmtDes", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppPntSet", "PmtDes", value)
        End Set
    End Property
    Public Shared Property PntPmtElv() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppPntSet", "PmtElv", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppPntSet", "PmtElv", value)
        End Set
    End Property
    Public Shared Property PntSymNam() As String
        Get
            Return RegGetValue("C3DTools", "AppPntSet", "SymNam", "SurveyPoint")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppPntSet", "SymNam", value)
        End Set
    End Property
    Public Shared Property PntSizUpd() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppPntSet", "SizUpd", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppPntSet", "SizUpd", value)
        End Set
    End Property
    Public Shared Property PntTxtFmt() As String
        Get
            ' A comma-separated field order, stored as text. The setter does not check which
            ' letters or how many fields are present.
            Return RegGetValue("C3DTools", "AppPntSet", "TxtFmt", "P,N,E,Z,D")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppPntSet", "TxtFmt", value)
        End Set
    End Property
    Public Shared Property PntUseNam() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppPntSet", "UseNam", False)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppPntSet", "UseNam", value)
        End Set
    End Property
#End Region


#Region "IMGDEDSurface"
    Public Shared Property SurColMaj() As Integer
        Get
            ' The surface colour settings are Integers with defaults 140 and 8. They are stored
            ' and returned as given, with no range check.
            Return RegGetValue("C3DTools", "AppSurSet", "ColMaj", 140)
        End Get
        Set(value As Integer)
            RegPutValue("C3DTools", "AppSurSet", "ColMaj", value)
        End Set
    End Property
    Public Shared Property SurColMin() As Integer
        Get
            Return RegGetValue("C3DTools", "AppSurSet", "ColMin", 8)
        End Get
        Set(value As Integer)
            RegPutValue("C3DTools", "AppSurSet", "ColMin", value)
        End Set
    End Property

    Public Shared Property SurDrwCon() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppSurSet", "DrwCon", False)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppSurSet", "DrwCon", value)
        End Set
    End Property
    Public Shared Property SurDrwInt() As Single
        Get
            ' As with GeoBorScl, the Double literal 2.0 is narrowed to Single on return.
            Return RegGetValue("C3DTools", "AppSurSet", "DrwInt", 2.0)
        End Get
        Set(value As Single)
            RegPutValue("C3DTools", "AppSurSet", "DrwInt", value)
        End Set
    End Property
    Public Shared Property SurDrwMax() As Integer
        Get
            ' The Integer default of 64000 is returned as stored, and the setter accepts any
            ' Integer, including zero or negatives.
            Return RegGetValue("C3DTools", "AppSurSet", "DrwMax", 64000)
        End Get
        Set(value As Integer)
            RegPutValue("C3DTools", "AppSurSet", "DrwMax", value)
        End Set
    End Property
    Public Shared Property SurDrwBnd() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppSurSet", "DrwBnd", True)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppSurSet", "DrwBnd", value)
        End Set
    End Property
    Public Shared Property SurDrwTin() As Boolean
        Get
            Return RegGetValue("C3DTools", "AppSurSet", "DrwTin", False)
        End Get
        Set(value As Boolean)
            RegPutValue("C3DTools", "AppSurSet", "DrwTin", value)
        End Set
    End Property

    Public Shared Property SurSptFmt() As String
        Get
            ' The spot format key goes through InsUniNam like the label keys, so each variant it
            ' produces keeps its own format string, "0.00" by default.
            Return RegGetValue("C3DTools", "AppSurSet", SupExtUnits.InsUniNam("SptFmt"), "0.00")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppSurSet", SupExtUnits.InsUniNam("SptFmt"), value)
        End Set
    End Property

    Public Shared Property SurTinMth() As String
        Get
            ' The method name is free text. The setter accepts any string, and nothing here checks
            ' it against a set of known methods.
            Return RegGetValue("C3DTools", "AppSurSet", "TinMth", "Dwyer")
        End Get
        Set(value As String)
            RegPutValue("C3DTools", "AppSurSet", "TinMth", value)
        End Set
    End Property
#End Region

End Class
