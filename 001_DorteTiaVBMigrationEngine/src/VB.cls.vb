' Declares empty mirror classes for the VB control, form, global and debug objects. Their members
' carry attribute metadata and have no working bodies: getters return Nothing and subs are empty.
' GlobalObject gathers the global properties and the load, resource, save and unload routines. Its
' picture routines take or return Mirror_stdole.StdPicture, and its Debug property is typed as the
' nested VB6Debug class. Option Strict On forbids implicit narrowing conversions and late binding
' throughout these declarations.
Option Strict On

Imports DorteTia.VB6Library

Public Class Mirror_VB

    <VB6Object("VB.Control"), VB6Translate("Object", VB6WarningID.None, MemberNameCS:="object")> Public Class Control
    End Class

    <VB6Translate("VB6Form", VB6WarningID.None), VB6Object("VB.Form")> Public Class Form
    End Class

    <VB6Object("VB.MDIForm"), VB6Translate("VB6MdiForm", VB6WarningID.None)> Public Class MDIForm
    End Class

    ''' <summary>
    ''' Every property getter in GlobalObject returns Nothing and every sub is empty, so nothing
    ''' here holds state between calls.
    ''' </summary>
    <VB6Object("VB.Global")> Public Class GlobalObject

        <VB6Translate("App6", "§p.App", VB6WarningID.None)> _
        Public ReadOnly Property App() As VB6App
            Get
                Return Nothing
            End Get
        End Property

        <VB6Translate("Clipboard6", VB6WarningID.None)> _
        Public ReadOnly Property Clipboard() As VB6Clipboard
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Forms() As VB6Forms
            Get
                Return Nothing
            End Get
        End Property

        <VB6Translate("Licenses6", VB6WarningID.None)> Public ReadOnly Property Licenses() As VB6Licenses
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The setter discards the assigned printer, so a read after a write still returns Nothing.
        ''' </summary>
        <VB6Translate("Printer6", "§p.Printer", VB6WarningID.None)> _
        Public Property Printer() As VB6Printer
            Get
                Return Nothing
            End Get
            Set(ByVal Value As VB6Printer)
            End Set
        End Property

        <VB6Translate("Printers6", "§p.Printers", VB6WarningID.None)> _
        Public ReadOnly Property Printers() As VB6Printers
            Get
                Return Nothing
            End Get
        End Property

        <VB6Translate("Screen6", "§p.Screen", VB6WarningID.None)> _
        Public ReadOnly Property Screen() As VB6Screen
            Get
                Return Nothing
            End Get
        End Property

        <VB6Translate("Load6", VB6WarningID.None)> _
        Public Sub Load(ByVal obj As Object)
        End Sub

        ''' <summary>
        ''' All five parameters are optional, so a bare LoadPicture() call binds here with FileName
        ''' empty and the numbers zero. In this class, only this routine and SavePicture carry a
        ''' warning ID other than None.
        ''' </summary>
        <VB6Translate("LoadPicture6", VB6WarningID.ColorConstants)> _
        Public Function LoadPicture( _
            Optional ByVal FileName As String = "", _
            Optional ByVal Size As Integer = 0, _
            Optional ByVal ColorDepth As Integer = 0, _
            Optional ByVal X As Single = 0.0!, _
            Optional ByVal Y As Single = 0.0!) As Mirror_stdole.StdPicture
            Return Nothing
        End Function

        <VB6Translate("LoadResData6", VB6WarningID.None, MemberNameCS:="§p.LoadResData")> Public Function LoadResData( _
            ByVal id As Object, ByVal type As Integer) As Object
            Return Nothing
        End Function

        <VB6Translate("LoadResPicture6", VB6WarningID.None, MemberNameCS:="§p.LoadResPicture")> Public Function LoadResPicture( _
            ByVal id As Object, ByVal restype As Integer) As Mirror_stdole.StdPicture
            Return Nothing
        End Function

        <VB6Translate("LoadResString6", VB6WarningID.None, MemberNameCS:="§p.LoadResString")> Public Function LoadResString(ByVal id As Integer) As String
            Return Nothing
        End Function

        <VB6Translate("SavePicture6", VB6WarningID.SavePictureFormat, SuppressDefaultMemberConversion:="0")> Public Sub SavePicture( _
            ByVal Picture As Mirror_stdole.StdPicture, _
            ByVal FileName As String)
        End Sub

        <VB6Translate("Unload6", VB6WarningID.None)> Public Sub Unload(ByVal obj As Object)
        End Sub

        ''' <summary>
        ''' VB6Debug resolves to the nested Mirror_VB.VB6Debug class below, because members of a
        ''' containing type take precedence over imported namespaces during name lookup.
        ''' </summary>
        Public ReadOnly Property Debug() As VB6Debug
            Get
                Return Nothing
            End Get
        End Property
    End Class

    <VB6Object("VB.Debug")> Public Class VB6Debug

        ''' <summary>
        ''' ParamArray lets callers pass any number of strings; with none, args is an empty array.
        ''' Both print methods carry the same GraphicMethod annotation.
        ''' </summary>
        <VB6Annotation(GraphicMethod:=True), VB6Translate("Write", "§p.DebugPrint", VB6WarningID.None)> Public Sub [Print](ByVal ParamArray args() As String)
        End Sub
        <VB6Translate("WriteLine", "§p.DebugPrintLine", VB6WarningID.None), VB6Annotation(GraphicMethod:=True)> Public Sub [PrintLine](ByVal ParamArray args() As String)
        End Sub
        Public Sub Assert(ByVal expression As Boolean)
        End Sub

    End Class

End Class
