''' <summary>
''' A form as the program's converted forms are: VB6 controls declared WithEvents, handlers with
''' Handles, and a control array (chkDay_000, chkDay_001) handled by chkDay_Click(Index).
''' </summary>
Public Class TestForm
    Inherits VB6Form

    Public WithEvents txtName As New VB6TextBox()
    Public WithEvents chkActive As New VB6CheckBox()
    Public WithEvents cboKind As New VB6ComboBox()
    Public chkDay_000 As New VB6CheckBox()
    Public chkDay_001 As New VB6CheckBox()
    Public chkDay As VB6ControlArray(Of VB6CheckBox)

    Public ChangeCount As Integer
    Public ChkClicks As Integer
    Public CboClicks As Integer
    Public DayClicks As New List(Of Short)

    Public Sub New()
        txtName.Name = "txtName"
        chkActive.Name = "chkActive"
        cboKind.Name = "cboKind"
        chkDay_000.Name = "chkDay_000"
        chkDay_001.Name = "chkDay_001"
        Controls.AddRange(New Control() {txtName, chkActive, cboKind, chkDay_000, chkDay_001})
        chkDay = New VB6ControlArray(Of VB6CheckBox)(chkDay_000, chkDay_001)
    End Sub

    Private Sub txtName_Change() Handles txtName.Change
        ChangeCount += 1
    End Sub

    Private Sub txtName_KeyPress(ByRef KeyAscii As Short) Handles txtName.KeyPress
        ' digits are refused, letters typed in upper case
        If KeyAscii >= 48 AndAlso KeyAscii <= 57 Then
            KeyAscii = 0
        Else
            KeyAscii = CShort(Asc(UCase(Chr(KeyAscii))))
        End If
    End Sub

    Private Sub chkActive_Click() Handles chkActive.Click
        ChkClicks += 1
    End Sub

    Private Sub cboKind_Click() Handles cboKind.Click
        CboClicks += 1
    End Sub

    Private Sub chkDay_Click(ByRef Index As Short)
        DayClicks.Add(Index)
    End Sub
End Class
