Imports System.IO
Imports System.Threading
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms as a user does: on a thread of their own, answering each message box
''' and cancelling each file dialog they open, on a database made from the shipped schema.
''' </summary>
Friend Module Harness

    ''' <summary>
    ''' A weather station at 41 N with the 12 months of every climate variable, Climate_id 1.
    ''' </summary>
    Public Const Station As String =
        "INSERT INTO Weather_Stations VALUES ('Lleida', 1, '413730', '003740', 200, 300000, 4600000);" &
        "INSERT INTO Batch_Clim (Climate_id, month, Tavg, Tmax, Tmin, RHavg, RHmax, RHmin, RADIAC, [Sunlight / h], Wind_speed, [R / mm], [Rf / day], [ET0(DD) / mm]) VALUES " &
        "(1,1,6,11,1,75,90,55,7,4.5,2,40,6,20),(1,2,8,13,3,70,88,50,10,5.5,2,35,5,30),(1,3,11,17,5,65,85,45,14,6.5,2.2,38,6,55)," &
        "(1,4,13,19,7,62,85,40,18,7.5,2.4,45,7,80),(1,5,17,23,11,60,82,38,22,8.5,2.4,50,7,110),(1,6,21,28,15,55,80,35,25,10,2.2,30,4,140)," &
        "(1,7,24,31,18,52,78,30,26,11,2.2,15,2,160),(1,8,24,31,18,55,80,32,22,10,2,20,3,140),(1,9,20,26,14,62,85,38,17,8,1.8,40,5,95)," &
        "(1,10,15,20,10,70,88,45,12,6,1.8,55,7,55),(1,11,10,15,5,75,90,52,8,5,2,50,6,30),(1,12,7,12,2,78,92,58,6,4,2,45,7,20);"

    ''' <summary>
    ''' Folder of the test binaries, where schema.sql is read from.
    ''' </summary>
    Private ReadOnly Output As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Forms need a single-threaded apartment, so steps run on a new STA thread; Join waits for it,
    ''' and any exception is rethrown on the test's thread with the original trace kept in the
    ''' message.
    ''' </summary>
    Public Sub OnUiThread(ByVal steps As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     steps()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    ''' <summary>
    ''' Does the user's action and returns the texts of the message boxes it showed.
    ''' </summary>
    Public Function Answering(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' A Windows Forms timer ticks on this thread's message loop, which keeps running inside a
        ' modal box or dialog, so each tick every 100 ms can close what the action opened.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' ToList takes a copy because closing forms changes OpenForms while it is being
                ' walked.
                For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If open.GetType().Name = "MessageBoxForm" Then
                        ' The text is every non-public string field of the box joined with spaces,
                        ' so callers match it with Contains.
                        texts.Add(String.Join(" ", open.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                              Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) f.GetValue(open))))
                        open.Close()
                    ElseIf open.GetType().Name = "DialogForm" Then
                        ' File dialogs are closed unanswered, which counts as cancelled.
                        open.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            ' The timer is disposed even if the action throws, so no tick fires later.
            timer.Dispose()
        End Try
        Return texts
    End Function

    Public Function NewDatabase(ByVal rows As String) As String
        ' A GUID name gives each test its own file; the .mdb extension matches what the program
        ' opens.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".mdb")
        ' Schema and rows run as one script.
        Execute(file, IO.File.ReadAllText(Path.Combine(Output, "schema.sql")) & rows)
        Return file
    End Function

    ''' <summary>
    ''' Points the program at a database as File > Data Base does.
    ''' </summary>
    Public Sub UseDatabase(ByVal file As String)
        DataBase = file
        ' CN is closed before its string changes, so the next Open in a form connects to the new
        ' file.
        CN.Close()
        CN.ConnectionString = "Data Source=" & file
    End Sub

    Public Sub Execute(ByVal file As String, ByVal sql As String)
        ' A connection of its own, separate from CN and disposed by Using.
        Using connection As New SqliteConnection("Data Source=" & file)
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Query(ByVal file As String, ByVal sql As String) As DataTable
        Dim table As New DataTable
        Using connection As New SqliteConnection("Data Source=" & file)
            Dim adapter As New SqliteDataAdapter(sql, connection)
            ' Fill opens and closes the still-closed connection by itself.
            adapter.Fill(table)
        End Using
        Return table
    End Function

End Module
