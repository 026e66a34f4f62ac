' Turns a serialized string into a jCollection and reads the integer stored under the key
' Stat.initTime.
Imports DorteTia.VB6Library

Public NotInheritable Class JcController

    Private Sub New()

        Throw New Exception("Can't initialize this class.")

    End Sub

    Public Shared Function ToJCol(ByVal str As String) As JColDLL.jCollection

        Dim jcol As New JColDLL.jCollection

        jcol.importString(str)

        Return jcol

    End Function

    Public Shared Function GetLastMemoryCheck(ByVal str As String) As Integer

        ' The string is parsed again on every call, because no collection is kept between calls.
        Return ToJCol(str).FindFirst(Of Integer)("Stat.initTime")


    End Function

End Class 'JcController
