''' <summary>
''' Main window that sends menu and toolbar clicks to other forms and holds the database they all
''' use. On load it shows Form10 modally, then turns off the three simulation commands. DataOpen,
''' run from the menu or the open button, stores the chosen .mdb path in DataBase, points the shared
''' connection CN at it and turns those commands on. Each command has a menu item and a toolbar
''' button that open the same form.
''' </summary>
Friend Class MDIForm1
    Inherits System.Windows.Forms.Form

    Private Sub MDIForm1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'cerrando la base de datos
        If CN.State = ConnectionState.Open Then
            CN.Dispose()
            CN.Close()
        End If
    End Sub

    Private Sub MDIForm1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Only the location flag is passed, so the window moves to the screen's top-left corner
        ' and the zero width and height are ignored.
        SetBounds(0, 0, 0, 0, System.Windows.Forms.BoundsSpecified.Location)

        ' ShowDialog blocks, so the rest of this setup waits until Form10 is closed.
        Form10.ShowDialog()

        'iniciar estos menus y botones como sin enabled
        mnuSimBatchData.Enabled = False
        mnuSimKcb.Enabled = False
        mnuSimETo.Enabled = False

        ' Like the menu items above, these buttons stay off until DataOpen gets a file name, so no
        ' simulation form opens before a database is chosen.
        ToolBatchData.Enabled = False
        ToolStripButton1.Enabled = False
        ToolET0.Enabled = False

    End Sub


    Public Sub mnuDataOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDataOpen.Click
        DataOpen()
    End Sub

    Public Sub mnuSimBatchData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSimBatchData.Click
        Form5.Show()


    End Sub


    Public Sub mnuSimETo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSimETo.Click
        Form2.Show()
    End Sub

    Public Sub mnuSimKcb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSimKcb.Click
        Form4.Show()


    End Sub
    ''' <summary>
    ''' End stops the process at once without raising FormClosed, so the CN check in the closing
    ''' handler does not run on this path.
    ''' </summary>
    Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
        End
    End Sub



    Private Sub AbrirToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbrirToolStripButton.Click
        DataOpen()

    End Sub



    Private Sub ToolET0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolET0.Click
        Form2.Show()
    End Sub

    Private Sub ToolBatchData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBatchData.Click
        Form5.Show()

    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Form4.Show()
    End Sub


    Public Sub DataOpen()
        CommonDialog1Open.Filter = "Archivos de Access (*.mdb)|*.mdb"
        CommonDialog1Open.ShowDialog()
        ' An empty name leaves DataBase, CN and the enabled commands as they were.
        If CommonDialog1Open.FileName <> "" Then
            DataBase = CommonDialog1Open.FileName
            ' CN was made from DataBase when Module7_ii was first used, so it is pointed at the
            ' chosen file here.
            CN.Close()
            CN.ConnectionString = "Provider = Microsoft.Jet.OLEDB.4.0;Data Source=" & DataBase

            mnuSimBatchData.Enabled = True
            mnuSimKcb.Enabled = True
            mnuSimETo.Enabled = True

            ToolBatchData.Enabled = True
            ToolStripButton1.Enabled = True
            ToolET0.Enabled = True
        End If
        MsgBox("You have selected the following data base " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & DataBase, MsgBoxStyle.Information, "SALTIRSOIL_M")
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        ' The manual is looked for next to the executable and opened by the shell's handler for
        ' .pdf files.
        System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\SALTIRSOIL_M.pdf")
    End Sub
End Class
