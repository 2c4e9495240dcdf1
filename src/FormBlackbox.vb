''' <summary>
''' Shows Blackbox_Data as ButtonBBLesen_Click stored it: the ten counters and the 21 entries of
''' the short-circuit log. The default instance is reused by ShowDialog, so the grids are filled
''' each time the form becomes visible, not only at Load.
''' </summary>
Public Class FormBlackbox

    Private Sub FormBlackbox_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles Me.VisibleChanged
        Dim CLI As Integer

        If Visible = False Then Exit Sub
        Text = MSGBOXTitle & " - Blackbox"

        DataGridViewZähler.Rows.Clear()
        DataGridViewZähler.Rows.Add("Überspannung", Blackbox_Data.Overvoltage)
        DataGridViewZähler.Rows.Add("Überstrom", Blackbox_Data.OverCurrent)
        DataGridViewZähler.Rows.Add("Übertemperatur vor KSM", Blackbox_Data.Overheat_Befor_KSM)
        DataGridViewZähler.Rows.Add("Übertemperatur während KSM", Blackbox_Data.Overheat_While_KSM)
        DataGridViewZähler.Rows.Add("14V-Fehler vor KSM", Blackbox_Data._14V_Error_Befor_KSM)
        DataGridViewZähler.Rows.Add("14V-Fehler während KSM", Blackbox_Data._14V_Error_While_KSM)
        DataGridViewZähler.Rows.Add("Verpolung 1", Blackbox_Data.Verpolung_1)
        DataGridViewZähler.Rows.Add("Verpolung 2", Blackbox_Data.Verpolung_2)
        DataGridViewZähler.Rows.Add("Verpolung 3", Blackbox_Data.Verpolung_3)
        DataGridViewZähler.Rows.Add("Dauerkurzschluss", Blackbox_Data.Dauerkurzschluss)

        ' Only entries 0 to 20 are read; entry 21 of the array stays empty.
        DataGridViewProtokoll.Rows.Clear()
        For CLI = 0 To 20
            With Blackbox_Data.DauerKS_Protokoll(CLI)
                DataGridViewProtokoll.Rows.Add(CLI + 1, .Spannung_1s_vor_KSM & "V", .Kurzschlussstrom & "A", .Spannung_1s_nach_KSM & "V", .Spannung_2s_nach_KSM & "V", .Spannung_3s_nach_KSM & "V")
            End With
        Next
    End Sub

    Private Sub ButtonSchließen_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSchließen.Click
        Close()
    End Sub
End Class
