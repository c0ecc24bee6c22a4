''' <summary>
''' Starts the application and uses a 200 ms WinForms timer to wait until an MDIForm1 is open and no
''' Form10 remains. It then records the top menu texts and six enabled flags, closes that window,
''' and asserts on the recorded values.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensAfterTheSplashWithSimulationsAndToolsDisabled()
        Dim menus As String() = Nothing
        Dim enabled As Boolean() = Nothing
        OnUiThread(
            Sub()
                ' Once the splash has gone, the main window's state is read and the window closed.
                Dim watch As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler watch.Tick,
                    Sub()
                        Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
                        Dim main As MDIForm1 = open.OfType(Of MDIForm1)().SingleOrDefault()
                        ' Leaves the tick early so polling continues. SingleOrDefault throws if
                        ' two MDIForm1 windows are open.
                        If main Is Nothing OrElse open.OfType(Of Form10)().Any() Then Exit Sub
                        ' Stopping first keeps later ticks from reading or closing the window
                        ' again.
                        watch.Stop()
                        menus = main.MainMenu1.Items.Cast(Of ToolStripItem)().Select(Function(m) m.Text).ToArray()
                        enabled = {main.mnuSimBatchData.Enabled, main.mnuSimKcb.Enabled, main.mnuSimETo.Enabled,
                                   main.ToolBatchData.Enabled, main.ToolStripButton1.Enabled, main.ToolET0.Enabled}
                        main.Close()
                    End Sub
                watch.Start()
                ' The timer is started beforehand because its ticks are what read and close the
                ' window Run shows.
                Call New MyApplication().Run({})
            End Sub)
        ' If no tick ever captured state, menus is still Nothing and this fails.
        Assert.Equal({"File", "Simulations", "Tools", "User's Manual"}, menus)
        Assert.Equal({False, False, False, False, False, False}, enabled)
    End Sub

End Class
