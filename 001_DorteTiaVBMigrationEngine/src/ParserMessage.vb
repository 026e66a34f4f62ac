Imports DorteTia.VB6Library
''' <summary>
''' Represents a message issued during the parsing phase.
''' </summary>
Public Class ParserMessage

    ''' <summary>
    ''' Fields are public and can be changed after construction; Time is not reset by this
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal kind As ParserMessageKind, ByVal text As String, ByVal statement As VBStatement, ByVal category As ParserMessageCategory)
        Me.Text = text
        Me.Kind = kind
        Me.Statement = statement
        Me.Category = category
    End Sub

    Public Text As String

    Public Kind As ParserMessageKind

    Public Statement As VBStatement

    Public [Exception] As System.Exception

    ''' <summary>
    ''' Stamped when the message object is created, not when it is logged; GetMessageText prints
    ''' this value.
    ''' </summary>
    Public Time As Date = Date.Now

    Public Category As ParserMessageCategory

    Public Cancel As Boolean

    ''' <summary>
    ''' Returns the message text appropriate for trace and GUI scenarios. If appendCategory is True the category code is appended to message text.
    ''' </summary>
    ''' <param name="appendCategory"></param>
    ''' <returns></returns>
    Public Function GetMessageText(Optional ByVal appendCategory As Boolean = False) As String
        Dim msg As String = Text
        ' Info category is never appended. Otherwise the code is shown as at least four
        ' uppercase hex digits, e.g. category 42 appends " [002A]".
        If appendCategory AndAlso Category <> ParserMessageCategory.Info Then
            msg &= " [" & Hex(CInt(Category)).PadLeft(4, "0"c) & "]"
        End If
        If DebugHelpers.ShowTimeInLog() Then
            Return "[" & Time.ToString("HH:mm:ss.fff") & "] " & msg
        Else
            Return msg
        End If
    End Function

    ''' <summary>
    ''' Returns the minimum trace level based on this message kind.
    ''' </summary>
    ''' <returns></returns>
    Public Function MinimumTraceLevel() As Integer
        ' Lower numbers mean more severe: Warning 2, Info 3, any other kind 1.
        If Kind = ParserMessageKind.Warning Then
            Return 2
        ElseIf Kind = ParserMessageKind.Info Then
            Return 3
        Else
            Return 1
        End If
    End Function
End Class

''' <summary>
''' Cancelable event argument carrying one ParserMessage, fixed at construction.
''' </summary>
Public Class ParseMessageEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Public Sub New(ByVal message As ParserMessage)
        m_Message = message
    End Sub

    Public ReadOnly Property Message() As ParserMessage
        Get
            Message = m_Message
        End Get
    End Property

    Private m_Message As ParserMessage
End Class

''' <summary>
''' Cancelable progress argument; the percentage is stored as given, with no range check.
''' </summary>
Public Class ParserProgressEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Public Sub New(ByVal percentage As Integer)
        m_Percentage = percentage
    End Sub

    Public ReadOnly Property Percentage() As Integer
        Get
            Percentage = m_Percentage
        End Get
    End Property

    Private m_Percentage As Integer
End Class
