Imports System.IO
Imports System.Threading
Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program as a user runs it: its database, then My.Application on a UI thread of its own,
''' whose default frmMain the tests drive. Dialogs that a job opens are answered through Dialog.
''' </summary>
Public Class App
    Implements IDisposable

    Public Const Database As String = "/usr/share/Telnomex/Validation Suite/telnomex.mdb"
    Public ReadOnly Main As frmMain
    Private ReadOnly program As Thread

    ''' <summary>
    ''' A new database from src/telnomex.sql; migrated adds new_timestamp as the startup does.
    ''' </summary>
    Public Shared Sub CreateDatabase(migrated As Boolean)
        Directory.CreateDirectory(Path.GetDirectoryName(Database))
        File.Delete(Database)
        SqliteConnection.CreateFile(Database)
        Execute(File.ReadAllText("telnomex.sql"))
        If migrated Then Execute("ALTER TABLE cycle_records ADD COLUMN new_timestamp DateTime; ALTER TABLE system_records ADD COLUMN new_timestamp DateTime")
    End Sub

    Public Shared Sub AddCycle(serial As String, time As DateTime, cycleNum As String, status As String)
        Execute("INSERT INTO cycle_records (firmware, unit, serial, new_timestamp, cycle_num, sonozyme, frequency, leap, set_temp, user_min_temp, user_max_temp, cycle_start_temp, cycle_end_temp, cycle_min_temp, cycle_max_temp, set_time, run_time, power, status) VALUES ('02010300', 1, ?, ?, ?, 'Y', '40', 'Y', '55', '50', '60', '45', '56', '44', '57', '10', '11', '80', ?)", serial, time, cycleNum, status)
    End Sub

    Public Shared Sub Execute(sql As String, ParamArray values() As Object)
        Using connection As New SqliteConnection("Data Source=" & Database), command As SqliteCommand = connection.CreateCommand()
            connection.Open()
            command.CommandText = sql
            For Each value As Object In values
                command.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Each row's fields joined by "|".
    ''' </summary>
    Public Shared Function Rows(sql As String) As List(Of String)
        Dim found As New List(Of String)
        Using connection As New SqliteConnection("Data Source=" & Database), command As SqliteCommand = connection.CreateCommand()
            connection.Open()
            command.CommandText = sql
            Using reader As SqliteDataReader = command.ExecuteReader()
                While reader.Read()
                    found.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) Convert.ToString(reader.GetValue(i), Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return found
    End Function

    ''' <summary>
    ''' Starts the program, in the given culture where one is named, and, unless told not to, waits
    ''' until its startup has loaded the live view.
    ''' </summary>
    Public Sub New(Optional waitForView As Boolean = True, Optional culture As String = Nothing)
        ' In the background: Mono routes Application.Exit's quit to the process's first UI thread, so
        ' a later one may outlive its closed window.
        program = New Thread(Sub()
                                 If culture IsNot Nothing Then Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
                                 My.Application.Run(New String() {})
                             End Sub)
        program.IsBackground = True
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        Main = WaitFor(Function() Application.OpenForms.OfType(Of frmMain)().FirstOrDefault(Function(form) form.IsHandleCreated))
        If waitForView Then WaitFor(Function() Ui(Function() Main.liveDataGrid.DataSource IsNot Nothing))
    End Sub

    Public Sub WaitForDongle()
        WaitFor(Function() Ui(Function() Main.lblDongle.Text = DongleLink.Address.ToUpper()))
    End Sub

    Public Function Ui(Of T)(read As Func(Of T)) As T
        Return CType(Main.Invoke(read), T)
    End Function

    Public Sub Ui(action As Action)
        Main.Invoke(action)
    End Sub

    ''' <summary>
    ''' The visible window with this title, once it has opened.
    ''' </summary>
    Public Shared Function Dialog(title As String) As Form
        Return WaitFor(Function() Application.OpenForms.Cast(Of Form)().ToArray().FirstOrDefault(Function(form) form.Visible AndAlso form.Text = title))
    End Function

    ''' <summary>
    ''' Answers the window with this title by its button with this text.
    ''' </summary>
    Public Shared Sub Answer(title As String, button As String)
        Dim window As Form = Dialog(title)
        window.Invoke(Sub() Controls(window).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick())
    End Sub

    ''' <summary>
    ''' Raises a control's event as a user's click does, through its protected On... method.
    ''' </summary>
    Public Shared Sub Raise(target As Control, method As String, e As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Public Shared Function Controls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(Controls(child)))
    End Function

    ''' <summary>
    ''' The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text).
    ''' </summary>
    Public Shared Function Message(box As Form) As String
        Return box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box).ToString()
    End Function

    Public Shared Function WaitFor(Of T)(found As Func(Of T), Optional seconds As Integer = 15) As T
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            Dim result As T = found()
            If result IsNot Nothing AndAlso Not result.Equals(False) Then Return result
            If DateTime.Now > deadline Then Throw New TimeoutException()
            Thread.Sleep(50)
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Main.IsDisposed Then
            ' Not waited for: a close that hangs fails the test instead of stopping the run.
            Main.BeginInvoke(Sub() Main.Close())
            program.Join(15000)
        End If
        ' The dongle search ends with a real program's process; here it would go on scanning the
        ' ports of the tests that follow.
        Search()?.Abort()
    End Sub

    ''' <summary>
    ''' The dongle search thread, once the startup has made it.
    ''' </summary>
    Public Function Search() As Thread
        Return CType(GetType(frmMain).GetField("connectThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Main), Thread)
    End Function
End Class
