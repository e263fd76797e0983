''' <summary>
''' Passes the form to RestoreWindow on load and to SaveWindow on close, and on load also sets DPI
''' scaling and a 380 by 170 size.
''' </summary>
Public Class frmLogin
    Private Sub frmLogin_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        SaveWindow(Me)
    End Sub

    Private Sub frmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreWindow(Me)

        ' These run after RestoreWindow, so this size replaces any size that call gave the form.
        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
        Me.Width = 380
        Me.Height = 170
    End Sub

End Class
