' Re-raises DG_Button clicks and DG_Combo selection changes as its own events with the original
' sender, and on hover shows the hovered control's value in a tooltip for 2.5 seconds.
Partial Public Class DG_TextFiltro

    Public Event DG_BottoneFiltro_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DG_CombovaloriChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub DG_Button_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG_Button.Click
        RaiseEvent DG_BottoneFiltro_Click(sender, e)
    End Sub

    Private Sub DG_Combo_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_Combo.SelectedValueChanged
        RaiseEvent DG_CombovaloriChanged(sender, e)
    End Sub

    Private Sub DG_Text_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_Text.MouseHover, DG_Combo.MouseHover
        ' Static keeps one ToolTip across all hovers.
        Static toolTip As New ToolTip
        ' Both controls share this handler; any sender not named DG_Text shows the combo's item.
        If sender.NAME = "DG_Text" Then
            toolTip.Show(DG_Text.Text, Me, 2500)
        Else
            toolTip.Show(DG_Combo.SelectedItem, Me, 2500)
        End If
    End Sub
End Class
