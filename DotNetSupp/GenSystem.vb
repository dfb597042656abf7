Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Runtime.CompilerServices

Namespace DotNetSupp

    ''' <summary>System helpers: message pumping, file-type filters, relative paths, file checks, swapping.</summary>
    Public Module GenSystem

        ''' <summary>Lets the WinForms message loop run (keeps a form responsive during a long loop).</summary>
        Public Sub DoEvents()
            Application.DoEvents()
        End Sub

        Public Sub SwapWith(Of T)(ByRef Val1 As T, ByRef Val2 As T)
            Dim Tmp As T = Val1
            Val1 = Val2
            Val2 = Tmp
        End Sub

        ' The extension forms are for Integer and UInteger only: a generic extension would also bind to Me inside a
        ' class and refuse SwapWith(Of T)(a, b) there.
        <Extension>
        Public Sub SwapWith(ByRef Val1 As Integer, ByRef Val2 As Integer)
            SwapWith(Of Integer)(Val1, Val2)
        End Sub

        <Extension>
        Public Sub SwapWith(ByRef Val1 As UInteger, ByRef Val2 As UInteger)
            SwapWith(Of UInteger)(Val1, Val2)
        End Sub

        ''' <summary>The leading number of a version text ("20.1s (LMS Tech)" gives 20.1).</summary>
        Public Function ToSingle(ByVal Str As String) As Single
            If Str Is Nothing Then Return 0
            Dim Num As String = New String(Str.Trim.TakeWhile(Function(c) Char.IsDigit(c) OrElse c = "."c).ToArray)
            Return GenStrings.ToSingle(Num)
        End Function

        ''' <summary>A version as major.minor (the host's 20.1 for version 20.1).</summary>
        Public Function ToSingle(ByVal Ver As Version) As Single
            If Ver Is Nothing Then Return 0
            Return GenStrings.ToSingle(Ver.Major.ToString & "." & Math.Max(0, Ver.Minor).ToString)
        End Function

#Region " FILE TYPES "
        ' A filter list holds extensions such as "grd" or ".grd" or "*.grd"; each is taken as the bare extension.
        Private Function BareExt(ByVal Ext As String) As String
            Return If(Ext, "").Trim.TrimStart("*"c).TrimStart("."c)
        End Function

        ' An entry may also be a description with its patterns, "Surfer Grid (*.grd)" or "X (*.a;*.b)".
        Private Function EntryExts(ByVal Ent As String) As List(Of String)
            Dim Txt As String = If(Ent, "")
            Dim Opn As Integer = Txt.LastIndexOf("(*")
            If Opn >= 0 AndAlso Txt.IndexOf(")"c, Opn) > Opn Then Txt = Txt.Substring(Opn + 1, Txt.IndexOf(")"c, Opn) - Opn - 1)
            Return Txt.Split(";"c).Select(Function(e) BareExt(e)).Where(Function(e) e.Length > 0).ToList
        End Function

        ''' <summary>A file dialog filter: "All supported|*.a;*.b|A files (*.a)|*.a|...|All files (*.*)|*.*".</summary>
        Public Function ExtFilters(ByVal ExtLst As List(Of String)) As String
            Dim Ents As List(Of String) = If(ExtLst, New List(Of String)).Where(Function(e) EntryExts(e).Count > 0).ToList
            Dim Exts As List(Of String) = Ents.SelectMany(Function(e) EntryExts(e)).ToList
            Dim Parts As New List(Of String)
            If Exts.Count > 1 Then Parts.Add("All supported|" & String.Join(";", Exts.Select(Function(e) "*." & e.ToLower)))
            For Each Ent As String In Ents
                Dim Pat As String = String.Join(";", EntryExts(Ent).Select(Function(e) "*." & e.ToLower))
                Parts.Add(If(Ent.Contains("(*"), Ent, EntryExts(Ent)(0).ToUpper & " files (" & Pat & ")") & "|" & Pat)
            Next
            Parts.Add("All files (*.*)|*.*")
            Return String.Join("|", Parts)
        End Function

        ''' <summary>The extensions as one text, "*.a;*.b" (a single text is returned as given).</summary>
        Public Function ExtString(ByVal ExtLst As List(Of String)) As String
            If ExtLst Is Nothing Then Return ""
            Return String.Join(";", ExtLst.SelectMany(Function(e) EntryExts(e)).Select(Function(e) "*." & e))
        End Function

        Public Function ExtString(ByVal Str As String) As String
            Return If(Str, "")
        End Function

        ''' <summary>True when the list holds the extension (with or without its dot, any case).</summary>
        Public Function ExtContains(ByVal ExtLst As List(Of String), ByVal Ext As String) As Boolean
            If ExtLst Is Nothing Then Return False
            Dim Bar As String = BareExt(Ext)
            If Bar.Length = 0 Then Return False
            Return ExtLst.Any(Function(e) EntryExts(e).Any(Function(x) String.Equals(x, Bar, StringComparison.OrdinalIgnoreCase)))
        End Function
#End Region

#Region " FILES "
        ''' <summary>True when the file exists and cannot be opened for exclusive writing.</summary>
        <Extension>
        Public Function FileInUse(ByVal FilNam As String) As Boolean
            If String.IsNullOrEmpty(FilNam) OrElse Not File.Exists(FilNam) Then Return False
            Try
                Using Fst As FileStream = File.Open(FilNam, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
                Return False
            Catch ex As IOException
                Return True
            Catch ex As UnauthorizedAccessException
                Return True
            End Try
        End Function

        ''' <summary>The file's path with Suffix added to its name and its extension set to NewExt ("a.las" → "a (Scaled).laz").</summary>
        Public Function FileNameAppended(ByVal FilNam As String, ByVal Suffix As String, ByVal NewExt As String) As String
            Dim Ext As String = If(String.IsNullOrEmpty(NewExt), Path.GetExtension(FilNam), If(NewExt.StartsWith("."), NewExt, "." & NewExt))
            Return Path.Combine(Path.GetDirectoryName(FilNam), Path.GetFileNameWithoutExtension(FilNam) & Suffix & Ext)
        End Function

        ''' <summary>Copies the file to "name.bak" beside it (Overwrite replaces an older backup).</summary>
        Public Sub BackupFile(ByVal FilNam As String, ByVal Overwrite As Boolean)
            If String.IsNullOrEmpty(FilNam) OrElse Not File.Exists(FilNam) Then Return
            Dim BakFil As String = Path.ChangeExtension(FilNam, ".bak")
            If File.Exists(BakFil) AndAlso Not Overwrite Then Return
            File.Copy(FilNam, BakFil, True)
        End Sub

        ''' <summary>True for a path that is not rooted (".\a.tif", "..\b\c.tif", "c.tif").</summary>
        Public Function IsRelativeName(ByVal FilNam As String) As Boolean
            If String.IsNullOrEmpty(FilNam) Then Return False
            Return Not Path.IsPathRooted(FilNam.Replace("\", Path.DirectorySeparatorChar))
        End Function

        Private Function Slashed(ByVal Pth As String) As String
            Return Pth.Replace("\", "/")
        End Function

        ''' <summary>TgtFil relative to the folder of BasFil (".\x" or "..\x"), with "\" as separator; TgtFil when on another root.</summary>
        Public Function GetRelativePath(ByVal BasFil As String, ByVal TgtFil As String) As String
            If String.IsNullOrEmpty(BasFil) OrElse String.IsNullOrEmpty(TgtFil) Then Return TgtFil
            Dim BasDir As String = Slashed(Path.GetDirectoryName(Slashed(BasFil))).TrimEnd("/"c) & "/"
            Dim BasUri As Uri = Nothing, TgtUri As Uri = Nothing
            If Not Uri.TryCreate("file://" & If(BasDir.StartsWith("/"), "", "/") & BasDir, UriKind.Absolute, BasUri) Then Return TgtFil
            If Not Uri.TryCreate("file://" & If(Slashed(TgtFil).StartsWith("/"), "", "/") & Slashed(TgtFil), UriKind.Absolute, TgtUri) Then Return TgtFil
            Dim RelUri As Uri = BasUri.MakeRelativeUri(TgtUri)
            If RelUri.IsAbsoluteUri Then Return TgtFil
            Dim Rel As String = Uri.UnescapeDataString(RelUri.ToString)
            If Not Rel.StartsWith("..") Then Rel = "./" & Rel
            Return Rel.Replace("/", "\")
        End Function

        ''' <summary>The reverse of GetRelativePath: RelFil (relative to the folder of BasFil) as a full path.</summary>
        Public Function GetRelativeRev(ByVal BasFil As String, ByVal RelFil As String) As String
            If String.IsNullOrEmpty(BasFil) OrElse String.IsNullOrEmpty(RelFil) Then Return RelFil
            If Not IsRelativeName(RelFil) Then Return RelFil
            Dim BasDir As String = Path.GetDirectoryName(BasFil.Replace("\", Path.DirectorySeparatorChar))
            Return Path.GetFullPath(Path.Combine(BasDir, RelFil.Replace("\", Path.DirectorySeparatorChar)))
        End Function
#End Region

        ''' <summary>The physical address of the first network adapter that has one, as 12 hex digits, or "".</summary>
        Public Function GetMacAddress() As String
            Try
                For Each Nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces
                    If Nic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                    Dim Adr As String = Nic.GetPhysicalAddress.ToString
                    If Adr.Length > 0 AndAlso Adr.Trim("0"c).Length > 0 Then Return Adr
                Next
            Catch
            End Try
            Return ""
        End Function

    End Module

End Namespace
