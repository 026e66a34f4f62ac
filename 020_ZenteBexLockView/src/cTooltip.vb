''' <summary>
'''     Wrapper class to emulate VB6 ToolTip2 control with minimal code changes required.
''' </summary>
Public Class cTooltip
    Implements IDisposable

    ''' <summary>
    ''' AutoPopDelay is how long a tip stays visible, so tips close after half a second.
    ''' </summary>
    Private m_DelayTime As Integer = 500

    Private m_ToolTip As ToolTip


    ''' <summary>
    ''' Create must run before AddTool, DelayTime, ToolText and Dispose, because they all use
    ''' the ToolTip made here.
    ''' </summary>
    Public Sub Create(ByVal frm As DorteTia.VB6Library.VB6Form)
        m_ToolTip = New ToolTip()
        m_ToolTip.AutoPopDelay = m_DelayTime
    End Sub

    Public Function AddTool(ByVal ctrl As Object, Optional ByVal sText As String = "") As Boolean
        ' An error while setting the tip is not raised; the result tells whether the tip was set.
        On Error Resume Next
        ' Objects that are not Controls are skipped.
        If TypeOf ctrl Is Control Then
            m_ToolTip.SetToolTip(CType(ctrl, Control), sText)
            AddTool = (Err.Number = 0)
        End If
    End Function

    Default Public WriteOnly Property DelayTime(ByVal dwType As ttDelayTimeConstants) As Integer
        Set(ByVal value As Integer)
            ' The type's low two bits pick the delay, as the tooltip's own TTDT_ numbers do:
            ' 2 (ttDelayShow) how long a tip stays, 3 before it shows, 1 between tips, 0 all three.
            Select Case dwType And ttDelayTimeConstants.ttDelayMask
                Case ttDelayTimeConstants.ttDelayShow
                    m_ToolTip.AutoPopDelay = value
                Case 3
                    m_ToolTip.InitialDelay = value
                Case 1
                    m_ToolTip.ReshowDelay = value
                Case Else
                    m_ToolTip.AutomaticDelay = value
            End Select
        End Set
    End Property

    Public WriteOnly Property MaxTipWidth As Short
        Set(ByVal value As Short)
        End Set
    End Property

    Public WriteOnly Property ToolText(ByVal ctrl As Object) As String
        Set(ByVal sText As String)
            ' Unlike AddTool, an object that is not a Control throws InvalidCastException
            ' here.
            m_ToolTip.SetToolTip(CType(ctrl, Control), sText)
        End Set
    End Property

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Free other state (managed objects).
            m_ToolTip.Dispose()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
