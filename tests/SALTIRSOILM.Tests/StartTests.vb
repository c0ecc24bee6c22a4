Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensAfterTheSplashWithSimulationsAndToolsDisabled()
        OnUiThread(
            Sub()
                MyProject.Forms.MDIForm1.Show()
                Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(open) TypeOf open Is Form10)
                Assert.Equal({"File", "Simulations", "Tools", "User's Manual"}, MyProject.Forms.MDIForm1.MainMenu1.Items.Cast(Of ToolStripItem)().Select(Function(m) m.Text).ToArray())
                Assert.False(MyProject.Forms.MDIForm1.mnuSimBatchData.Enabled)
                Assert.False(MyProject.Forms.MDIForm1.mnuSimKcb.Enabled)
                Assert.False(MyProject.Forms.MDIForm1.mnuSimETo.Enabled)
                Assert.False(MyProject.Forms.MDIForm1.ToolBatchData.Enabled)
                Assert.False(MyProject.Forms.MDIForm1.ToolStripButton1.Enabled)
                Assert.False(MyProject.Forms.MDIForm1.ToolET0.Enabled)
                MyProject.Forms.MDIForm1.Close()
            End Sub)
    End Sub

End Class
