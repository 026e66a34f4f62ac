' Wraps a late-bound VB6SupportLib.Utils COM object, which is created on first use and then
' reused, and lets callers invoke any of its methods by name.
Imports System.Reflection
Public Class VB6SupportUtils

    Private Shared m_UtilsObject As Object
    Private Shared ReadOnly Property UtilsObject As Object
        Get
            If m_UtilsObject Is Nothing Then
                Try
                    m_UtilsObject = CreateObject("VB6SupportLib.Utils")
                Catch ex As Exception
                    ' If the component cannot be created, the user is warned and the error is
                    ' thrown again, so Execute fails instead of returning a result.
                    MsgBox("Please ensure that the VB6SupportLib.dll COM component is installed", MsgBoxStyle.Critical, "Unable to proceed")
                    Throw ex
                End Try
            End If
            Return m_UtilsObject
        End Get
    End Property

    Public Shared Function Execute(methodName As String, ParamArray args As Object()) As Object
        Return UtilsObject.GetType.InvokeMember(methodName, BindingFlags.InvokeMethod, Nothing, UtilsObject, args)
    End Function

End Class
