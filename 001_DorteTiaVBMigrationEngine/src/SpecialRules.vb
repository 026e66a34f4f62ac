''' <summary>
''' Pluggable rules adjust how type libraries and their symbols are imported during migration.
''' SpecialRuleBase supplies neutral defaults (False or Nothing) for every hook, so a rule overrides
''' only what it handles. SpecialRules overrides the hooks with fixes keyed on specific library
''' names, GUIDs and type names. SpecialRulesManager walks the shared SpecialRules list in order.
''' Boolean hooks succeed if any rule says True, and most string hooks take the first non-Nothing
''' answer. GetSymbolNetName instead feeds each rule's result into the next, so list order decides
''' precedence.
''' </summary>
Public MustInherit Class SpecialRuleBase
    Public Overridable Function IsDiscardableTypeLibrary(ByVal libName As String, ByVal prj As VBProject) As Boolean
        Return False
    End Function

    Public Overridable Function RenameType(ByVal typeName As String) As String
        Return Nothing
    End Function

    Public Overridable Function GetTypelibFileName(ByVal fileName As String, ByVal guid As String, ByVal version As String, ByVal lcid As String, ByVal prj As VBProject) As String
        Return Nothing
    End Function

    Public Overridable Function GetTypelibEquivalentAssemblyFilename(ByVal fileName As String, ByVal guid As String, ByVal version As String, ByVal lcid As String, ByVal prj As VBProject) As String
        Return Nothing
    End Function

    Public Overridable Function GetTypeLibAlternateName(ByVal typeLibName As String) As String
        Return Nothing
    End Function

    Public Overridable Function IsKnownPIA(ByVal name As String) As Boolean
        Return False
    End Function

    Public Overridable Function ParseTypeInTypeLib(ByVal symbol As VBSymbol, ByVal ty As Type) As Boolean
        Return False
    End Function

    Public Overridable Function RenameEvent(ByVal typeSymb As VBSymbol, ByVal methodSymb As VBSymbol, ByVal rightName As String) As String
        Return Nothing
    End Function

    Public Overridable Function GetSymbolNetName(ByVal symbol As VBSymbol, ByVal netName As String) As String
        Return Nothing
    End Function

    ''' <summary>
    ''' True when some referenced type in the namespace has a short name whose presence in typeNames
    ''' equals matchValue. For example, with "SHDocVw.ShellWindows" referenced, the lowered name
    ''' "shdocvw.shellwindows" starts with "shdocvw." and its rest "shellwindows" is in the list, so
    ''' matchValue True returns True. With matchValue False, it returns True as soon as a type in
    ''' the namespace is outside the list.
    ''' </summary>
    Protected Function AnyTypeIsReferenced(ByVal prj As VBProject, ByVal matchValue As Boolean, ByVal namespac As String, ByVal ParamArray typeNames() As String) As Boolean
        namespac = namespac.ToLower() & "."
        ' Lowers typeNames in place so Array.IndexOf can compare case-insensitively against the
        ' lowered referenced names; this alters the array the caller passed.
        For i As Integer = 0 To typeNames.Length - 1
            typeNames(i) = typeNames(i).ToLower()
        Next
        For Each s As String In prj.ReferencedTypes.Values
            If s.ToLower().StartsWith(namespac) AndAlso Array.IndexOf(typeNames, s.ToLower().Substring(namespac.Length)) >= 0 = matchValue Then
                Return True
            End If
        Next
        Return False
    End Function
End Class

Public Class SpecialRules
    Inherits SpecialRuleBase
    ''' <summary>
    ''' The SHDocVw library is discarded only when none of the listed types is referenced.
    ''' COMSVCSLib is discarded only when every referenced type in its namespace is one of the
    ''' listed types, or when none is referenced.
    ''' </summary>
    Public Overrides Function IsDiscardableTypeLibrary(ByVal libName As String, ByVal prj As VBProject) As Boolean
        ' return false to force the typelib should not be discarded

        If Functions.IsAnyOf(libName, "MSDataReportLib", "DHTMLPAGELIB", "Extensibility", "WebClassLibrary") Then
            ' pure VB 
            Return True

        ElseIf Functions.EqualStrings(libName, "SHDocVw") Then
            ' discard if only ShdocVw.Shelldispatch is referenced 
            Return Not AnyTypeIsReferenced(prj, True, "SHDocVw", "InternetExplorer", _
                "ShellNameSpace", "ShellShellNameSpace", "ShellUIHelper", "ShellWindows")

        ElseIf Functions.EqualStrings(libName, "COMSVCSLib") Then
            ' These are MTS interop consts (deprecated) 
            Return Not AnyTypeIsReferenced(prj, False, "COMSVCSLib", "ContextInfo", _
                "ObjectContext", "SecurityProperty", "IMTxAS")
        End If
        Return False
    End Function

    Public Overrides Function RenameType(ByVal typeName As String) As String
        ' \d+ requires a numeric suffix, so "ADODB.Recordset20" maps to "ADODB.Recordset". Plain
        ' "ADODB.Recordset" gets Nothing, and the manager then keeps the name unchanged.
        If System.Text.RegularExpressions.Regex.IsMatch(typeName, "^ADODB\.Recordset\d+$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            ' conversion from ADOR typelib -> ADODB typelib 
            Return "ADODB.Recordset"
        ElseIf System.Text.RegularExpressions.Regex.IsMatch(typeName, "^ADODB\.PositionEnum_Param", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Return "ADODB.PositionEnum"
        End If
        Return Nothing
    End Function

    Public Overrides Function GetTypelibFileName(ByVal fileName As String, ByVal guid As String, ByVal version As String, ByVal lcid As String, ByVal prj As VBProject) As String
        If Functions.IsAnyOf(guid, "EAB22AC0-30C1-11CF-A7EB-0000C05BAE0B") Then
            ' actual registered shdocv.dll in Win2000+ are not compatible VB6-wise 
            Return ParseHelpers.CombinePath(System.Environment.GetFolderPath(Environment.SpecialFolder.System), "shdocvw.dll")
        End If
        Return Nothing
    End Function

    Public Overrides Function GetTypelibEquivalentAssemblyFilename(ByVal fileName As String, ByVal guid As String, ByVal version As String, ByVal lcid As String, ByVal prj As VBProject) As String
        ' Replacement assemblies are looked up beside the running engine assembly.
        Dim path As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        If Functions.IsAnyOf(guid, "00025E04-0000-0000-C000-000000000046", "00025E01-0000-0000-C000-000000000046") Then
            ' registered dao 3.6 is not compatible 
            Dim s As String = IO.Path.Combine(path, "DAO.DLL")
            ' A missing file falls through to Nothing, so other rules or the default lookup
            ' decide.
            If IO.File.Exists(s) Then Return s

        ElseIf Functions.IsAnyOf(guid, "EE008642-64A8-11CE-920F-08002B369A33") Then
            ' RDO 2.0 is referred TLB and PIA 
            Dim s As String = IO.Path.Combine(path, "RDO.DLL")
            If IO.File.Exists(s) Then Return s

        End If
        Return Nothing
    End Function

    Public Overrides Function GetTypeLibAlternateName(ByVal typeLibName As String) As String
        ' The prefix check is case-sensitive, unlike IsKnownPIA.
        If typeLibName.StartsWith("Microsoft.SqlServer.msxml6_interop") Then
            ' we reference the PIA: ignore the primary interop assembly created by SQL Server
            Return "msxml6_interop"
        End If
        Return Nothing
    End Function

    Public Overrides Function IsKnownPIA(ByVal name As String) As Boolean
        ' Lowered so the prefix checks below ignore case; "microsoft.office.interop." needs the
        ' trailing dot to match.
        name = name.ToLower()
        If name.StartsWith("microsoft.stdformat") OrElse name.StartsWith("microsoft.mshtml") _
            OrElse name.StartsWith("microsoft.sqlserver") _
            OrElse name.StartsWith("microsoft.office.interop.") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returning True makes the manager stop asking other rules about this type.
    ''' </summary>
    Public Overrides Function ParseTypeInTypeLib(ByVal symbol As VBSymbol, ByVal ty As Type) As Boolean
        ' FullName can be Nothing for some reflected types; such types are left to other rules.
        If ty.FullName Is Nothing Then
            Return False

        ElseIf Functions.EqualStrings(ty.FullName, "ADODB.DataTypeEnum") AndAlso ty.GetField("adDBFileTime") Is Nothing Then
            ' ADOR.DBTypeEnum.adDBFileTime is not mapped in typelib but in PIA -- add it
            Dim symb As New VBSymbol("adDBFileTime", Nothing, symbol, SymbolKind.Const, SymbolScope.Global, SymbolModifiers.None, Nothing)
            symb.NetType = GetType(Short)
            ' Stored as a Short to match the NetType set above.
            symb.Value = 137
            symb.SetModifiers(SymbolModifiers.External)
            symbol.Symbols.Add(symb)
            Return True

        ElseIf Functions.EqualStrings(ty.FullName, "ADODB.PositionEnum_Param") Then
            ' clear these deprecated enums 
            symbol.Symbols.Clear()
            Return True

        ElseIf ty.FullName.StartsWith("mshtml.") AndAlso ty.Name.EndsWith("Class") Then
            ' fix Microsoft HTML PIA - VB6 parsing Events events 
            For Each symb As VBSymbol In symbol.Symbols
                If symb.Kind = SymbolKind.Event Then
                    ' mshtml.HTMLDocumentEvents2_Event_onclick() -> mshtml.HTMLDocumentEvents2_onclick()
                    symb.Name = System.Text.RegularExpressions.Regex.Replace(symb.Name, "^.+Events\d?_Event_", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                End If
            Next
            Return True
        End If
        Return False
    End Function

    Public Overrides Function RenameEvent(ByVal typeSymb As VBSymbol, ByVal methodSymb As VBSymbol, ByVal rightName As String) As String
        ' The parameter count selects the one-parameter overload; other FileDownload signatures
        ' fall through to Nothing.
        If typeSymb.FullName = "SHDocVwCtl.WebBrowser" AndAlso _
           Functions.EqualStrings(rightName, "FileDownload") AndAlso methodSymb.Parameters.Count = 1 Then
            ' WebBrowser.FileDownload(1 param) should become FileDownload2 
            Return rightName & "2"

        ElseIf typeSymb.FullName.StartsWith("mshtml.") AndAlso methodSymb.IsFunction() Then
            ' override some method mapped as event handler in typelib but with different signature
            ' mshtml.HTMLDocument.onreadystatechange(ByReadOnly)
            Dim symb As VBSymbol = typeSymb.Symbols(rightName)
            If symb IsNot Nothing AndAlso symb.Kind = SymbolKind.Event Then
                Return rightName
            End If
        End If
        Return Nothing
    End Function

    Public Overrides Function GetSymbolNetName(ByVal symbol As VBSymbol, ByVal netName As String) As String
        ' Returns the name unchanged, which keeps the manager's chained value as it was.
        Return netName
    End Function
End Class
Public Class SpecialRulesManager
    ''' <summary>
    ''' Shared, mutable list; the order of entries sets which rule answers first. With an empty list
    ''' every hook returns its neutral default.
    ''' </summary>
    Public Shared SpecialRules As New List(Of SpecialRuleBase)

    Public Shared Function IsDiscardableTypeLibrary(ByVal libName As String, ByVal prj As VBProject) As Boolean
        For Each specialRule As SpecialRuleBase In SpecialRules
            If specialRule.IsDiscardableTypeLibrary(libName, prj) Then Return True
        Next
        Return False
    End Function

    Public Shared Function RenameType(ByVal typeName As String) As String
        For Each specialRule As SpecialRuleBase In SpecialRules
            Dim ret As String = specialRule.RenameType(typeName)
            If ret IsNot Nothing Then Return ret
        Next
        ' Unlike the other string hooks, this one falls back to the input name, so callers always
        ' get a usable type name.
        Return typeName
    End Function

    Public Shared Function GetTypelibFileName(ByVal fileName As String, ByVal guid As String, ByVal version As String, ByVal lcid As String, ByVal prj As VBProject) As String
        For Each specialRule As SpecialRuleBase In SpecialRules
            Dim ret As String = specialRule.GetTypelibFileName(fileName, guid, version, lcid, prj)
            If ret IsNot Nothing Then Return ret
        Next
        Return Nothing
    End Function

    Public Shared Function GetTypelibEquivalentAssemblyFilename(ByVal fileName As String, ByVal guid As String, ByVal version As String, ByVal lcid As String, ByVal prj As VBProject) As String
        For Each specialRule As SpecialRuleBase In SpecialRules
            Dim ret As String = specialRule.GetTypelibEquivalentAssemblyFilename(fileName, guid, version, lcid, prj)
            If ret IsNot Nothing Then Return ret
        Next
        Return Nothing
    End Function

    Public Shared Function GetTypeLibAlternateName(ByVal typeLibName As String) As String
        For Each specialRule As SpecialRuleBase In SpecialRules
            Dim ret As String = specialRule.GetTypeLibAlternateName(typeLibName)
            If ret IsNot Nothing Then Return ret
        Next
        Return Nothing
    End Function

    Public Shared Function IsKnownPIA(ByVal name As String) As Boolean
        For Each specialRule As SpecialRuleBase In SpecialRules
            If specialRule.IsKnownPIA(name) Then Return True
        Next
        Return False
    End Function

    Public Shared Function ParseTypeInTypeLib(ByVal symbol As VBSymbol, ByVal ty As Type) As Boolean
        For Each specialRule As SpecialRuleBase In SpecialRules
            If specialRule.ParseTypeInTypeLib(symbol, ty) Then Return True
        Next
        Return False
    End Function

    Public Shared Function RenameEvent(ByVal typeSymb As VBSymbol, ByVal methodSymb As VBSymbol, ByVal rightName As String) As String
        ' Guards the rules, which dereference typeSymb.FullName without checking.
        If typeSymb Is Nothing Then Return Nothing

        For Each specialRule As SpecialRuleBase In SpecialRules
            Dim ret As String = specialRule.RenameEvent(typeSymb, methodSymb, rightName)
            If ret IsNot Nothing Then Return ret
        Next
        Return Nothing
    End Function

    Public Shared Function GetSymbolNetName(ByVal symbol As VBSymbol, ByVal netName As String) As String
        For Each specialRule As SpecialRuleBase In SpecialRules
            Dim ret As String = specialRule.GetSymbolNetName(symbol, netName)
            ' Every rule runs, and each non-Nothing result replaces netName, so a later rule sees
            ' and can override an earlier rule's output.
            If ret IsNot Nothing Then netName = ret
        Next
        Return netName
    End Function

End Class
