' Declares the converter's state: two mutable public fields and four read-only references to the
' code generator, project item, project and solution.
Imports DorteTia.VB6Library
Imports System.Collections.Generic

''' -----------------------------------------------------------------------------
''' <summary>
''' Converts Expressions and Statements to VB.Net Statements
''' </summary>
''' -----------------------------------------------------------------------------
Partial Public Class ExpressionConverter

    Public CurrentStatement As VBStatement
    Public ExpressionUsesDynamic As Boolean

    ''' <summary>
    ''' Read-only fields can be assigned only in a constructor or initializer, so these four
    ''' references stay fixed for each instance.
    ''' </summary>
    Public ReadOnly CodeGenerator As CodeGenerator
    Public ReadOnly ProjectItem As VBProjectItem
    Public ReadOnly Project As VBProject
    Public ReadOnly Solution As VBSolution

End Class
