Partial Class Form5

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A blank or spaces-only name stops here, before any table is read or any output is
        ' written.
        If Trim(TextBox1.Text) = "" Then
            MsgBox("Write the name of the table of simulation cases", vbExclamation, "SALTIRSOIL_M")
            Exit Sub
        End If

        ' EJECUCION_POR_LOTES_2 reads the cases from input_table and closes Form11 when it ends.
        input_table = Trim(TextBox1.Text)
        Form11.Show()
        ' The batch runs synchronously, so the end message follows it, also when a case was
        ' skipped with its own message.
        Call EJECUCION_POR_LOTES_2()

        MsgBox("The batch simulation has ended", vbInformation, "SALTIRSOIL_M")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
