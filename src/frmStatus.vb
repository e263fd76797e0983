''' <summary>
''' Status window that keeps its saved placement between openings and, once the user confirms, sets
''' the CancelJob flag and closes.
''' </summary>
Public Class frmStatus
    Private Sub frmStatus_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        SaveWindow(Me)
    End Sub

    Private Sub frmStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreWindow(Me)

        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
        ' Set after RestoreWindow, so this fixed size overrides any size it applied.
        Me.Width = 384
        Me.Height = 192
    End Sub

  
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' DefaultButton2 makes No the default answer, so pressing Enter does not cancel.
        If MsgBox(GetMsg(Me.Name, "msgCancel"), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, QuestionTitle) = MsgBoxResult.Yes Then
            CancelJob = True
            Me.Close()
        End If
    End Sub

End Class
