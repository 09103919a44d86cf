''' <summary>
''' Picks a day for a date field. The caller sets ControlToUpdate, which gets the day as a short
''' date; the calendar starts on the day the box holds, when the calendar can show it.
''' </summary>
Public Class frmCalendar

    Public ControlToUpdate As TextBox

    Private Sub frmCalendar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not AppIcon Is Nothing Then
            Me.Icon = AppIcon
        End If
        If IsDate(ControlToUpdate.Text) AndAlso CDate(ControlToUpdate.Text) >= MonthCalendar1.MinDate AndAlso CDate(ControlToUpdate.Text) <= MonthCalendar1.MaxDate Then
            MonthCalendar1.SetDate(CDate(ControlToUpdate.Text))
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ControlToUpdate.Text = Format(MonthCalendar1.SelectionStart, "d")
        Me.Close()
    End Sub

    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        btnOK_Click(sender, e)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
