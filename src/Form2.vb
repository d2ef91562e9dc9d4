''' <summary>
''' Stage window whose label Form1 rewrites during a repair; on load the label moves to a fixed
''' position.
''' </summary>
Public Class Form2

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblInfo.Left = 12
        lblInfo.Top = 30

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()

    End Sub

End Class
