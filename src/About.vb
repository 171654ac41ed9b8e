''' <summary>
''' Small window whose single menu item closes it; Form1 opens it.
''' </summary>
Public Class About

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        '退出
        Me.Close()
    End Sub

End Class
