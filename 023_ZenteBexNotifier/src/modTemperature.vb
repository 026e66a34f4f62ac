''' <summary>
''' Looks up the temperature unit recorded for a serial number and converts temperatures between
''' Kelvin, Fahrenheit and Celsius.
''' </summary>
Module modTemperature

    Function GetTempUnitFromSN(ByVal sSN As String) As String

        Dim jcTemp As New ZenteBex.JColDLL.jCollection

        jcTemp = modMain.GetJcObjectFromLocksProxy(sSN)

        Dim sReturn As String = "F"

        ' F is the default. Only a TempList whose Units value is exactly C changes the result, and
        ' the collection is zapped either way.
        If jcTemp.Contains("TempList") Then
            If jcTemp.qi("TempList").qi("Units").sst("F") = "C" Then
                sReturn = "C"
            End If
        End If

        jcTemp.ZAP()
        jcTemp = Nothing

        Return sReturn

    End Function
    ''' <summary>
    ''' Converts dInTemp from unit sFrom (K, F, otherwise C) to unit sTo
    ''' </summary>
    Function ConvertTempFromTo(ByVal dInTemp As Single, ByVal sFrom As String, ByVal sTo As String) As Single

        ' Unit codes are case-sensitive, and an unrecognised sTo falls to each else branch. From
        ' F, any sTo other than C yields Kelvin, while 212 F to C gives (212-32)*5/9 = 100.
        If sFrom = sTo Then Return dInTemp

        If sFrom = "K" Then
            If sTo = "C" Then
                Return (dInTemp - 273.15)
            Else
                Return (dInTemp - 273.15) / 5 * 9 + 32
            End If
        ElseIf sFrom = "F" Then
            If sTo = "C" Then
                Return (dInTemp - 32) * 5 / 9
            Else
                Return (dInTemp - 32) * 5 / 9 + 273.15
            End If
        Else
            If sTo = "F" Then
                Return dInTemp / 5 * 9 + 32
            Else
                Return dInTemp + 273.15
            End If
        End If

    End Function

End Module
