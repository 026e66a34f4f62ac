Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports DorteTia.VB6Library

Public Class PragmaFileCreator
    Public ReadOnly Solution As VBSolution

    Public ReadOnly UseGlobalPragmaFile As Boolean

    Public ReadOnly FilePath As String

    Public FileText As String

    Public Sub New(solution As VBSolution, useGlobalPragmaFile As Boolean)
        Me.Solution = solution
        Me.UseGlobalPragmaFile = useGlobalPragmaFile
        ' Only Projects(0) is used, so the solution must contain at least one project, whichever
        ' project the warnings come from.
        FilePath = System.IO.Path.Combine(Me.Solution.Projects(0).FilePath, "VBMigrationPartner.pragmas")

    End Sub

    Public Sub Create()
        Dim sb As New System.Text.StringBuilder()
        Dim isEdition3 As Boolean = LicenseInfo.Current.Edition >= 3

        ' Only key presence is tested on this collection; the contents of the warning groups are
        ' never read here.
        Dim warningGroups = Me.Solution.GetWarningGroups(WarningKind.All)
        Dim notSupportedWarnings As String = ""
        If isEdition3 Then
            If warningGroups.ContainsKey("2A4") Then
                ' §n separates the emitted lines, and a trailing §n§n leaves a blank line before
                ' the next block.
                OutputCode.AppendCode(sb, "' Attempt to refactor Gosub keywords into calls to separate methods§n'## project:ConvertGosubs True§n§n")
            End If
        End If

        OutputCode.AppendCode(sb, "' All public methods and properties in ActiveX DLL and ActiveX Control projects are marked as referenced§n" _
                   & "' so that will be never removed when looking for unused members§n" _
                   & "'## project:MarkPublicAsReferenced§n§n")

        If isEdition3 Then
            If warningGroups.ContainsKey("501") _
                OrElse warningGroups.ContainsKey("511") _
                OrElse warningGroups.ContainsKey("701") _
                OrElse warningGroups.ContainsKey("711") Then
                OutputCode.AppendCode(sb, "' Remark out all unreferenced members that aren't referenced from elsewhere in the solution§n" _
                            & "' The second argument (True) enables safe mode: only members that aren't reaching via late-binding are removed. This group includes §n" _
                            & "' Declare, Const, variables and private methods. You can perform more aggressive member removal by setting this parameter to False.§n" _
                            & "' TODO: Before the final migration you should set the first argument to ""On"", to remove unused members rather than just remarking then§n" _
                            & "'## project:RemoveUnusedMember Remarks, True§n§n")
            End If
        End If

        If isEdition3 Then
            If warningGroups.ContainsKey("521") OrElse warningGroups.ContainsKey("6F1") Then
                OutputCode.AppendCode(sb, "' Remark out unreachable portions of code (e.g. code that follows a GoTo or an Exit Sub statement and that §n" _
                           & "' isn't the target of a Goto, GoSub or On Error Goto statement)§n" _
                           & "'## project:RemoveUnreachableCode Remarks§n§n")
            End If
        End If

        ' FileText is assigned only here, so it stays Nothing until Create runs; calling Create
        ' again rebuilds it from scratch.
        Me.FileText = sb.ToString()
    End Sub
End Class
