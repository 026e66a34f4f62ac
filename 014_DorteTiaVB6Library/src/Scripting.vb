' Holds the named integer values for string comparison, drive kinds, file attribute bits, file
' open modes, special folders, standard streams and tristate flags as enums nested in one class,
' each with a VB6Object attribute.
Imports System

Public Class Scripting

    <VB6Object("Scripting.CompareMethod")> _
    Public Enum CompareMethod
        BinaryCompare = 0
        DatabaseCompare = 2
        TextCompare = 1
    End Enum

    <VB6Object("Scripting.DriveTypeConst")> _
    Public Enum DriveTypeConst
        CDRom = 4
        Fixed = 2
        RamDisk = 5
        Remote = 3
        Removable = 1
        UnknownType = 0
    End Enum

    <VB6Object("Scripting.FileAttribute")> _
    Public Enum FileAttribute
        [Alias] = 1024
        Archive = 32
        Compressed = 2048
        Directory = 16
        Hidden = 2
        Normal = 0
        [ReadOnly] = 1
        System = 4
        Volume = 8
    End Enum

    <VB6Object("Scripting.IOMode")> _
    Public Enum IOMode
        ForAppending = 8
        ForReading = 1
        ForWriting = 2
    End Enum

    <VB6Object("Scripting.SpecialFolderConst")> _
    Public Enum SpecialFolderConst
        SystemFolder = 1
        TemporaryFolder = 2
        WindowsFolder = 0
    End Enum

    <VB6Object("Scripting.StandardStreamTypes")> _
    Public Enum StandardStreamTypes
        StdErr = 2
        StdIn = 0
        StdOut = 1
    End Enum

    <VB6Object("Scripting.Tristate")> _
    Public Enum Tristate
        TristateFalse = 0
        ''' <summary>
        ''' As Integer literals, &amp;HFFFFFFFE is -2 and &amp;HFFFFFFFF is -1. TristateMixed and
        ''' TristateUseDefault share -2, so a stored -2 cannot tell which of the two was meant.
        ''' </summary>
        TristateMixed = &HFFFFFFFE
        TristateTrue = &HFFFFFFFF
        TristateUseDefault = &HFFFFFFFE
    End Enum
End Class
