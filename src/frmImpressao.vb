''' <summary>
''' Preview form; callers set its viewer's report source, then show it.
''' </summary>
Public Class frmImpressao

    Private Sub frmImpressao_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
