Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the tests on one UI thread against the program's own frmMain default instance, with the
''' SQL Server stand-in started once on a free port and a fresh database for each test.
''' </summary>
Module Harness
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly dataFolder As String = Path.Combine(Path.GetTempPath(), "braneRa-tests-" & Process.GetCurrentProcess().Id)
    Private ReadOnly ui As Thread
    Private server As Process
    Private databaseCount As Integer
    Public ServerName As String

    Sub New()
        ui = New Thread(Sub()
                                 For Each action In work.GetConsumingEnumerable()
                                     action()
                                 Next
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Dim port = FreePort()
        Dim here = AppDomain.CurrentDomain.BaseDirectory
        server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" --data ""{1}"" --port {2} --create Template --schema ""{3}""",
            Path.Combine(here, "SqlServer.exe"), dataFolder, port, Path.Combine(here, "Database", "Destination.sql"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Do
            Dim line = server.StandardOutput.ReadLine()
            If line Is Nothing Then Throw New InvalidOperationException("The SQL Server stand-in did not start: " & server.StandardError.ReadToEnd())
            If line.Contains("listening") Then Exit Do
        Loop
        ' The runner unloads the tests' application domain, or ends the process.
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf StopServer
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf StopServer
        ServerName = "localhost," & port
    End Sub

    Private Sub StopServer(sender As Object, e As EventArgs)
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
        Directory.Delete(dataFolder, True)
    End Sub

    Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>
    ''' Runs action on the UI thread and rethrows what it throws.
    ''' </summary>
    Sub OnUi(action As Action)
        If Thread.CurrentThread Is ui Then
            action()
            Return
        End If
        Dim failure As ExceptionDispatchInfo = Nothing
        Using finished As New ManualResetEventSlim
            work.Add(Sub()
                         Try
                             action()
                         Catch ex As Exception
                             failure = ExceptionDispatchInfo.Capture(ex)
                         Finally
                             finished.Set()
                         End Try
                     End Sub)
            finished.Wait()
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>
    ''' The program's main window, shown, with the destination set to a new database.
    ''' </summary>
    Function MainForm(Optional database As String = Nothing) As BraneRa.frmMain
        ' The default instance is one per thread: the program's modules use the UI thread's.
        If Thread.CurrentThread IsNot ui Then Throw New InvalidOperationException("Use the form on the UI thread")
        Dim form = Global.BraneRa.My.MyProject.Forms.frmMain
        If Not form.Visible Then form.Show()
        form.txtDestSql.Text = ServerName
        form.txtDestDatabase.Text = If(database, NewDatabase())
        form.txtLog.Text = NewFolder()
        Return form
    End Function

    Function NewDatabase() As String
        databaseCount += 1
        Dim name = "Test" & databaseCount
        File.Copy(Path.Combine(dataFolder, "Template.db"), Path.Combine(dataFolder, name & ".db"))
        Return name
    End Function

    Function NewFolder() As String
        Dim folder = Path.Combine(dataFolder, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Function Connect(database As String) As SqlConnection
        Connect = New SqlConnection("Data Source=" & ServerName & ";Initial Catalog=" & database & ";Integrated Security=SSPI;")
        Connect.Open()
    End Function

    Function Query(database As String, sql As String, ParamArray values() As Object) As DataTable
        Query = New DataTable
        Using con = Connect(database), cmd As New SqlCommand(sql, con)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@" & i, values(i))
            Next
            Query.Load(cmd.ExecuteReader())
        End Using
    End Function

    Function Scalar(database As String, sql As String, ParamArray values() As Object) As Object
        Dim table = Query(database, sql, values)
        Return If(table.Rows.Count = 0, Nothing, table.Rows(0)(0))
    End Function

    ''' <summary>
    ''' Runs action on the UI thread and returns the caption and text of the message box it shows,
    ''' closing it, as "caption|text"; Nothing when none is shown.
    ''' </summary>
    Function MessageOf(action As Action) As String
        Return WhileShown(action, "MessageBoxForm", Function(box) box.Text & "|" & CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
    End Function

    ''' <summary>
    ''' Runs action on the UI thread; a timer ticking in the modal loop reads the form of the type
    ''' named that action shows and closes it. Returns what was read.
    ''' </summary>
    Function WhileShown(action As Action, typeName As String, read As Func(Of Form, String)) As String
        Dim seen As String = Nothing
        OnUi(Sub()
                 Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                 AddHandler timer.Tick, Sub()
                                            For Each shown In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = typeName).ToList()
                                                seen = read(shown)
                                                shown.Close()
                                            Next
                                        End Sub
                 timer.Start()
                 Try
                     action()
                 Finally
                     timer.Dispose()
                 End Try
             End Sub)
        Return seen
    End Function

    Sub Execute(database As String, sql As String, ParamArray values() As Object)
        Query(database, sql, values)
    End Sub
End Module
