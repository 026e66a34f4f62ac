' Exposes the frmTempCalibrator form as a code: when Cmd equals "TEMPCAL", Action calls the form's
' Show with the arguments 1 and Nothing and returns True. Label and Description are read from the
' form each time they are asked for, so a change to the form's Text changes the label.
Imports ZenteBex.LockView.Codez

Namespace Codez
    ''' <summary>
    ''' Opens the temperature calibration form. Label and Description are both read from that form.
    ''' </summary>
    Public Class TemperatureCalibrationCode
        Implements ICode

        Public ReadOnly Property Code As String Implements ICode.Code
            Get
                Return "TEMPCAL"
            End Get
        End Property
        Public ReadOnly Property Label As String Implements ICode.Label
            Get
                Return frmTempCalibrator.Text
            End Get
        End Property
        Public ReadOnly Property Description As String Implements ICode.Description
            Get
                Return MoreWindowsForm.GetFormName(frmTempCalibrator)
            End Get
        End Property
        Public Property Cmd As String Implements ICode.Cmd
        Public Function Action() As Boolean Implements ICode.Action
            frmTempCalibrator.Show(1, Nothing)
            Return True
        End Function
        Public Function Trigger() As Boolean Implements ICode.Trigger
            ' Matches Cmd against "TEMPCAL" with VB's = operator; a Cmd of Nothing counts as empty
            ' text and fails.
            Return (Cmd = Code)
        End Function
        Public Function IsExportable() As Boolean Implements ICode.IsExportable
            ' Stays exportable even while IsInMoreWindows hides it because no debugger is
            ' attached.
            Return True
        End Function
        Public Function IsInMoreWindows() As Boolean Implements ICode.IsInMoreWindows
            ' Listed in More Windows only while a debugger is attached.
            Return Debugger.IsAttached
        End Function
    End Class
End Namespace
