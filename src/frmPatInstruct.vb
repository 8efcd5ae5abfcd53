''' <summary>
''' Instruction dialog whose OK button simply closes the form.
''' </summary>
Public Class frmPatInstruct


    Private Sub bttnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bttnOk.Click
        Me.Close()
    End Sub
End Class
