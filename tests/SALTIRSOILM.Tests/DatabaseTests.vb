''' <summary>
''' Opens two new databases in turn through the main window's open action, answering each message
''' box, and checks that the batch, Kcb and ET0 entries in both menu and toolbar become enabled. It
''' then checks that the ET0 form lists only the second database's station and that closing the main
''' window leaves the shared connection CN closed.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub OpeningADatabaseEnablesTheEntriesAndASecondOneIsUsedInstead()
        Dim first As String = NewDatabase(Station)
        Dim second As String = NewDatabase("INSERT INTO Weather_Stations (Station, Climate_id) VALUES ('Zaragoza', 2);")
        OnUiThread(
            Sub()
                Dim main As MDIForm1 = MyProject.Forms.MDIForm1
                main.Show()
                For Each file As String In {first, second}
                    main.CommonDialog1Open.FileName = file
                    ' The one message box the open action shows names the file just opened.
                    Assert.Contains(file, Answering(AddressOf main.DataOpen).Single())
                Next
                Assert.True(main.mnuSimBatchData.Enabled And main.mnuSimKcb.Enabled And main.mnuSimETo.Enabled)
                Assert.True(main.ToolBatchData.Enabled And main.ToolStripButton1.Enabled And main.ToolET0.Enabled)

                main.ToolET0.PerformClick()
                Assert.Equal({"Zaragoza"}, MyProject.Forms.Form2.ComboBox1.Items.Cast(Of Object)().ToArray())
                main.Close()
                Assert.Equal(ConnectionState.Closed, CN.State)
            End Sub)
    End Sub

End Class
