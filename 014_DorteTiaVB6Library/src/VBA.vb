' Gathers the named integer values for string conversion, input method status and calendar choice
' as enums nested in one class, each with a VB6Object attribute.
Imports System.Runtime.InteropServices
Imports System

Public Class VBA

    <VB6Object("VBA.VbStrConv")> _
    Public Enum VbStrConv
        vbUpperCase = 1
        vbLowerCase = 2
        vbProperCase = 3
        vbWide = 4
        vbNarrow = 8
        vbKatakana = 16
        vbHiragana = 32
        vbUnicode = 64
        vbFromUnicode = 128
    End Enum

    <VB6Object("VBA.VbIMEStatus")> _
    Public Enum VbIMEStatus
        vbIMENoOp = 0 'Compatibilité
        vbIMEModeNoControl = 0 '2.0

        vbIMEOn = 1 'Compatibilité
        vbIMEModeOn = 1 '2.0

        vbIMEOff = 2 'Compatibilité
        vbIMEModeOff = 2 '2.0

        vbIMEDisable = 3 'Compatibilité
        vbIMEModeDisable = 3 '2.0

        vbIMEHiragana = 4 'Compatibilité
        vbIMEModeHiragana = 4 '2.0

        vbIMEKatakanaDbl = 5 'Compatibilité
        vbIMEModeKatakana = 5 '2.0

        vbIMEKatakanaSng = 6 'Compatibilité
        vbIMEModeKatakanaHalf = 6 '2.0

        vbIMEAlphaDbl = 7 'Compatibilité
        vbIMEModeAlphaFull = 7 '2.0

        vbIMEAlphaSng = 8 'Compatibilité
        vbIMEModeAlpha = 8 '2.0

        vbIMEModeHangulFull = 9

        vbIMEModeHangul = 10  '2.0
    End Enum

    <VB6Object("VBA.VbCalendar")> _
    Public Enum VbCalendar
        vbCalGreg = 0
        vbCalHijri = 1
    End Enum
End Class
