' Defines the day, week and format-kind values as enums nested in one class, each with a VB6Object
' attribute.
Imports System

Public Class StdFormat

    <VB6Object("StdFormat.FirstDayOfWeek")> _
    Public Enum FirstDayOfWeek
        ''' <summary>
        ''' 0 defers to the system setting, and 1 to 7 run from Sunday to Saturday, so fmtWednesday
        ''' is 4, three past fmtSunday.
        ''' </summary>
        fmtDayUseSystem = 0
        fmtSunday = 1
        fmtMonday = 2
        fmtTuesday = 3
        fmtWednesday = 4
        fmtThursday = 5
        fmtFriday = 6
        fmtSaturday = 7
    End Enum

    <VB6Object("StdFormat.FirstWeekOfYear")> _
    Public Enum FirstWeekOfYear
        fmtWeekUseSystem = 0
        fmtFirstJan1 = 1
        fmtFirstFourDays = 2
        fmtFirstFullWeek = 3
    End Enum

    <VB6Object("StdFormat.FormatType")> _
    Public Enum FormatType
        fmtGeneral = 0
        fmtCustom = 1
        fmtPicture = 2
        fmtObject = 3
        fmtCheckbox = 4
        fmtBoolean = 5
        fmtBytes = 6
    End Enum
End Class
