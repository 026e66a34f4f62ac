' Bridges the seven-argument BeforeNavigate2 event between typed delegates and an Object array
' that carries the arguments through dispatch. EventHandler and Raise pack the arguments into the
' array in a fixed order, pDisp first and Cancel last, and pass it to Interceptor.DispatchEvent or
' VB6Utils.DispatchEvent. Dispatch unpacks that array for one handler and writes the ByRef values
' back into it. Afterwards both entry points copy slots 1 to 6 back into their ByRef parameters,
' so the array carries edits from handler to caller.
Namespace Events

Public Delegate Sub VB6BeforeNavigate2EventHandler(ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean)

Partial Public Class VB6BeforeNavigate2EventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Form of the handler used for control arrays: the same parameters, preceded by the element
    ''' index. Dispatch picks it whenever index is zero or more.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        ' This check runs only in debug builds; in other builds a short array fails with an index
        ' error at the first missing slot.
        Debug.Assert(args.Length = 7, "Invalid # of parameters!")


        Dim pDisp As Object = args(0)

        Dim URL As Object = args(1)

        Dim Flags As Object = args(2)

        Dim TargetFrameName As Object = args(3)

        Dim PostData As Object = args(4)

        Dim Headers As Object = args(5)

        ' CType turns a Nothing slot into False, so a missing Cancel value reads as not cancelled.
        Dim Cancel As Boolean = CType(args(6), Boolean)

        ' A negative index selects the plain delegate, and zero or more selects the array form.
        ' The handler must be of the matching delegate type or the CType cast throws
        ' InvalidCastException.
        If index < 0 Then
            CType(handler, VB6BeforeNavigate2EventHandler)( _
    pDisp, _
    URL, _
    Flags, _
    TargetFrameName, _
    PostData, _
    Headers, _
    Cancel)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    pDisp, _
    URL, _
    Flags, _
    TargetFrameName, _
    PostData, _
    Headers, _
    Cancel)
        End If

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.
        args(1) = URL

        args(2) = Flags

        args(3) = TargetFrameName

        args(4) = PostData

        args(5) = Headers

        args(6) = Cancel
    End Sub

    Public Sub EventHandler(ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean)
        Dim args() As Object = {pDisp, _
                                URL, _
                                Flags, _
                                TargetFrameName, _
                                PostData, _
                                Headers, _
                                Cancel _
                               }

        Interceptor.DispatchEvent(args)

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.

        URL = args(1)

        Flags = args(2)

        TargetFrameName = args(3)

        PostData = args(4)

        Headers = args(5)

        Cancel = CType(args(6), Boolean)

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean)
        Dim args() As Object = {pDisp, _
                                URL, _
                                Flags, _
                                TargetFrameName, _
                                PostData, _
                                Headers, _
                                Cancel _
                               }

        VB6Utils.DispatchEvent(sender, eventName, args)

        URL = args(1)

        Flags = args(2)

        TargetFrameName = args(3)

        PostData = args(4)

        Headers = args(5)

        Cancel = CType(args(6), Boolean)

    End Sub

End Class

End Namespace
