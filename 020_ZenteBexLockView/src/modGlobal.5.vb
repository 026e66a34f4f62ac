' Builds the LAN timing section of a form at run time by cloning the template row at index 0 of
' five control arrays into rows 1 to 3. Each new row is stacked 340 units below the template and
' relabelled as retry interval, retry count or failure interval. The tab order runs from 1 to 7
' across the hour and minute boxes.
Imports System.Math
Imports DorteTia.VB6Library
Imports DorteTia.VBLib
Imports ixlaLix
Imports ZenteBex.LockView.lvCred.CredServiceConst

Partial Public Module modGlobal

    ''' <summary>
    ''' The form is late-bound, so the control arrays named here must exist on whatever form is
    ''' passed.
    ''' </summary>
    Public Sub MakeLanControls(frm As Object)

        Dim iIdxCount As Short

        ' Elements 1 to 3 are loaded only once, so a second call returns early when lblLanTimes
        ' already holds more than its template.
        If frm.lblLanTimes.Count > 1 Then Exit Sub

        ' Gives the template row the first two tab stops so the new rows can continue the
        ' sequence.
        frm.txtLanTimeHH(0).TabIndex = 1
        frm.txtLanTimeMM(0).TabIndex = 2

        For iIdxCount = 1 To 3
            frm.lblLanTimes.Load(iIdxCount)
            ' Row offsets grow by 340, so row 3 sits 1020 below the template.
            frm.lblLanTimes(iIdxCount).Top = frm.lblLanTimes(0).Top + (iIdxCount * 340)
            frm.lblLanTimes(iIdxCount).Left = frm.lblLanTimes(0).Left
            frm.lblLanTimes(iIdxCount).Visible = True

            frm.lblLanMins.Load(iIdxCount)
            frm.lblLanMins(iIdxCount).Top = frm.lblLanMins(0).Top + (iIdxCount * 340)
            frm.lblLanMins(iIdxCount).Left = frm.lblLanMins(0).Left
            frm.lblLanMins(iIdxCount).Visible = True
            frm.lblLanMins(iIdxCount).Caption = frm.lblLanMins(0).Caption

            frm.txtLanTimeHH.Load(iIdxCount)
            frm.txtLanTimeHH(iIdxCount).Top = frm.txtLanTimeHH(0).Top + (iIdxCount * 340)
            frm.txtLanTimeHH(iIdxCount).Left = frm.txtLanTimeHH(0).Left
            frm.txtLanTimeHH(iIdxCount).Visible = True

            frm.txtLanTimeMM.Load(iIdxCount)
            frm.txtLanTimeMM(iIdxCount).Top = frm.txtLanTimeMM(0).Top + (iIdxCount * 340)
            frm.txtLanTimeMM(iIdxCount).Left = frm.txtLanTimeMM(0).Left
            frm.txtLanTimeMM(iIdxCount).Visible = True

            frm.lblC.Load(iIdxCount)
            frm.lblC(iIdxCount).Top = frm.lblC(0).Top + (iIdxCount * 340)
            frm.lblC(iIdxCount).Left = frm.lblC(0).Left
            frm.lblC(iIdxCount).Visible = True

            If iIdxCount = 1 Then 'Retry Interval Time
                frm.lblLanTimes(iIdxCount).Caption = "Retry Interval:"
                frm.txtLanTimeHH(iIdxCount).TabIndex = 3
                frm.txtLanTimeMM(iIdxCount).TabIndex = 4
            ElseIf iIdxCount = 2 Then 'Retry Count
                frm.lblLanTimes(iIdxCount).Caption = "Retry Count:"
                frm.lblLanMins(iIdxCount).Caption = "attempts"
                frm.txtLanTimeMM(iIdxCount).MaxLength = 2
                frm.txtLanTimeMM(iIdxCount).Width = 330
                ' Right-aligns the narrowed box with the template minutes box: with Left 1000 and
                ' Width 500, it gets Left 1170.
                frm.txtLanTimeMM(iIdxCount).Left = frm.txtLanTimeMM(0).Left + frm.txtLanTimeMM(0).Width - frm.txtLanTimeMM(iIdxCount).Width
                ' Retry count is a single number, so its hour box and lblC element are hidden and
                ' only one tab stop is used.
                frm.txtLanTimeHH(iIdxCount).Visible = False
                frm.lblC(iIdxCount).Visible = False
                frm.txtLanTimeMM(iIdxCount).TabIndex = 5
            Else 'Failure Interval
                frm.lblLanTimes(iIdxCount).Caption = "Failure Interval:"
                frm.txtLanTimeHH(iIdxCount).TabIndex = 6
                frm.txtLanTimeMM(iIdxCount).TabIndex = 7
            End If
        Next iIdxCount

    End Sub

End Module
