' Represents one error entry in a connection's error list. Callers see ADODB.Error-style
' properties, but only code in the same assembly can set them. An entry is built either from an
' error number with optional text, where the final Description comes from
' ADOException.GetDescription, or from a caught .NET exception, which it keeps in the Exception
' property. The conversion operators let the object travel inside VB6Variant values and come back
' out.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library

<ProgId("ADOLibrary.Error"), VB6ObjectAttribute("ADODB.Error"), DefaultProperty("Description")> Public Class ADOError

    ''' <summary>
    ''' Description is not the argument as given: the number and the text both go to
    ''' ADOException.GetDescription, and its result is stored. HelpContext, HelpFile, NativeError
    ''' and SQLState keep their defaults unless set afterwards, as ADOErrors does for NativeError.
    ''' </summary>
    Friend Sub New(ByVal number As Integer, Optional ByVal description As String = "", Optional ByVal source As String = "")
        Me.Number = number
        Me.Description = ADOException.GetDescription(number, description)
        Me.Source = source
    End Sub

    Friend Sub New(ByVal exception As Exception)
        ' Wrapped exceptions always get number 9999 and the exception's message as Description, while Source stays Nothing.
        Me.Number = 9999
        Me.Description = exception.Message
        Me.Exception = exception
    End Sub

    ''' <summary>
    ''' Every setter in this class is Friend, so outside code sees read-only properties while the
    ''' error collection can still fill them in after construction.
    ''' </summary>
    Private m_Number As Integer
    Public Property Number As Integer
        Get
            Return m_Number
        End Get
        Friend Set(ByVal value As Integer)
            m_Number = value
        End Set
    End Property

    Private m_Description As String
    <DispId(0)> Public Property Description As String
        Get
            Return m_Description
        End Get
        Friend Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    Private m_HelpContext As Integer
    Public Property HelpContext As Integer
        Get
            Return m_HelpContext
        End Get
        Friend Set(ByVal value As Integer)
            m_HelpContext = value
        End Set
    End Property

    Private m_HelpFile As String
    Public Property HelpFile As String
        Get
            Return m_HelpFile
        End Get
        Friend Set(ByVal value As String)
            m_HelpFile = value
        End Set
    End Property

    Private m_NativeError As Integer
    Public Property NativeError As Integer
        Get
            Return m_NativeError
        End Get
        Friend Set(ByVal value As Integer)
            m_NativeError = value
        End Set
    End Property

    Private m_Source As String
    Public Property Source As String
        Get
            Return m_Source
        End Get
        Friend Set(ByVal value As String)
            m_Source = value
        End Set
    End Property

    Private m_SQLState As String
    Public Property SQLState As String
        Get
            Return m_SQLState
        End Get
        Friend Set(ByVal value As String)
            m_SQLState = value
        End Set
    End Property

    Private m_Exception As Exception
    Public Property Exception As Exception
        Get
            Return m_Exception
        End Get
        Friend Set(ByVal value As Exception)
            m_Exception = value
        End Set
    End Property

    ''' <summary>
    ''' Both operators defer to VB6Variant's generic helpers, so an ADOError can be stored in a
    ''' variant-typed slot and read back.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As ADOError
        Return VB6Variant.ConvertToType(Of ADOError)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOError) As VB6Variant
        Return VB6Variant.ConvertFromType(Of ADOError)(obj)
    End Operator

End Class
