Imports System.CodeDom
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.GeneratorServices
Imports DorteTia.VBLibrary.Internal


Partial Public Class ExpressionConverter

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Checks whether an argument identifies a property whose value is the default member
    ''' of its type. In VB6 possible only for late-bound properties, in VB.NET and C#
    ''' for properties explicitly flagged as such.
    ''' </summary>
    ''' <param name="symbol">Property represented by the argument.</param>
    ''' <param name="argText">Converted argument being checked. argText must not yet have
    ''' been converted to default member syntax.</param>
    ''' <returns>True if the argument identifies a default member property whose value is
    ''' wrapped in a new GetDefaultMember call, false otherwise.</returns>
    '''--------------------------------------------------------------------------------
    Protected Function CheckMissingGetDefaultMember(ByVal symbol As VBSymbol, ByVal argText As String) As Boolean

        If Not symbol.RequiresDefaultMemberSupport(True) Then
            ' Is not a default member
            Return False
        ElseIf TranslateHelpers.WrapGetDefaultMember(argText) = argText OrElse argText.Length = 0 Then
            ' Already explicitly wrapped or not a valid value
            Return False
        ElseIf TranslateHelpers.UseCSharp AndAlso argText.StartsWith("VB6Helpers.Invoke") Then
            ' Do not wrap this
            Return False
        End If

        ' Remove previous entries for this item (probably should avoid adding them in the first place)
        For i As Integer = CodeGenerator.NeedGetDefaultMember.Count - 1 To 0 Step -1
            ' Earlier entries whose bracket-free text is a suffix of argText are dropped, so the
            ' longer expression replaces them. The loop runs backwards so RemoveAt does not shift
            ' indexes not yet visited.
            If argText.EndsWith(Functions.DeleteDelimiters(CodeGenerator.NeedGetDefaultMember(i), "[", "]")) Then
                CodeGenerator.NeedGetDefaultMember.RemoveAt(i)
            End If
        Next i

        ' Add for later processing
        CodeGenerator.NeedGetDefaultMember.Add(argText)

        ' True means argText was queued in NeedGetDefaultMember for later wrapping.
        Return True

    End Function

    '''--------------------------------------------------------------------------------
    ''' <summary>
    ''' Converts arguments of functions that return resource references. This is different
    ''' in VB6 and VB.NET and occurs for the functions LoadResString, LoadResData and
    ''' LoadResPicture.
    ''' </summary>
    ''' <param name="text">Current text.</param>
    ''' <param name="symb">Program element that contains the argument.</param>
    ''' <param name="mainArg">Argument to convert.</param>
    ''' <returns>Converted text.</returns>
    '''--------------------------------------------------------------------------------
    Protected Overridable Function ConvertResourceReference( _
       ByVal text As String, _
       ByVal symb As VBSymbol, _
       ByVal mainArg As VBArgument) As String

        ' We need at least one operand
        If mainArg.Operands.Count < 1 Then Return text

        Dim id As DorteTia.VB6Library.VB6WarningID
        Dim resID As Object = Nothing
        Dim typeSymb As VBSymbol

        Dim typeArg As String
        Dim prefix As String

        'Added Try to prevent hangs when symbol cannot be resolved (VB2C#-063)
        Try
            ' If evaluation throws, resID stays Nothing and the call gets a warning instead of a
            ' resource reference.
            resID = mainArg.Operands(0).Evaluate(ProjectItem, ArgumentKind.Constant, True)
        Catch ex As Exception
            ' Ignore evaluation errors
        End Try


        typeSymb = Nothing
        typeArg = Nothing

        If mainArg.Operands.Count >= 2 Then

            ' Analyze second operand
            typeSymb = mainArg.Operands(1).Symbol

            If typeSymb.Kind = SymbolKind.Literal Then
                typeArg = typeSymb.Name
            ElseIf typeSymb.Kind = SymbolKind.Const Then
                typeArg = typeSymb.Value.ToString()
            ElseIf typeSymb.Kind = SymbolKind.EnumItem AndAlso typeSymb.ParentSymbol.Name = "LoadResConstants" Then
                ' Two stage mapping
                Dim enumMember As String = typeSymb.Name
                ' The enum names map to the same numeric codes as a literal or constant type, so
                ' the prefix lookup below handles all three forms alike.
                If enumMember = "vbResBitmap" Then
                    typeArg = "0"
                ElseIf enumMember = "vbResIcon" Then
                    typeArg = "1"
                ElseIf enumMember = "vbResCursor" Then
                    typeArg = "2"
                End If

            End If

        End If

        ' Determine the prefix and the warning to use
        prefix = ""

        Select Case symb.Name

            Case "LoadResString"

                prefix = "str" : id = VB6WarningID.LoadResStringTranslated

            Case "LoadResPicture"

                If Functions.IsAnyOf(typeArg, New String() {"0", "1", "2"}) Then
                    ' LoadResPicture types start at 0, so one is added for the 1-based Choose: 0
                    ' gives bmp, 1 ico, 2 cur.
                    prefix = Choose(CInt(typeArg) + 1, "bmp", "ico", "cur").ToString()
                End If
                id = VB6WarningID.LoadResPictureTranslated

            Case "LoadResData"

                If Functions.IsAnyOf(typeArg, New String() {"1", "2", "3", "6"}) Then
                    ' Choose is 1-based, so type 1 gives cur, 2 bmp, 3 ico and 6 str. The IsAnyOf
                    ' gate keeps the index off the Nothing entries at 4 and 5.
                    prefix = Choose(CInt(typeArg), "cur", "bmp", "ico", Nothing, Nothing, "str").ToString()
                End If
                id = VB6WarningID.LoadResDataTranslated

        End Select

        ' Generate the resource reference
        If Not resID Is Nothing AndAlso prefix.Length > 0 Then

            ' A reference is generated only when both the ID and the prefix are known. Otherwise
            ' the text is left unchanged and warning id is added.
            text = GenerateResourceReference(prefix, resID)

        Else

            CodeGenerator.AppendWarning(id)

        End If

        ' This is added whether or not a reference was generated.
        If prefix = "cur" Then
            CodeGenerator.AppendWarning(VB6WarningID.ResourceCursorConverted) ' VB2C#-172
        End If
        If prefix = "ico" Then
            CodeGenerator.PendingIconWarning = True
        End If

        Return text

    End Function

    Private Function GenerateResourceReference(ByVal prefix As String, ByVal resId As Object) As String
        If TranslateHelpers.UseCSharp Then
            Return GenerateResourceReferenceCS(prefix, resId)
        Else
            ' With prefix str and resId 101 this gives My.Resources.str101.
            Return OutputCode.FormatString("My.Resources.§0§1", prefix, resId)
        End If
    End Function

End Class
