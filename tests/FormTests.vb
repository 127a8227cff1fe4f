' WinForms under Mono wants one form at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests
    <Fact>
    Public Sub ProgramStarts()
        ' The viewer is started as its own process under mono, with its path quoted so a base
        ' directory containing spaces still works.
        Dim program As Process = Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EDKFileViewer.exe") & """")
        ' WaitForExit returns False when the process is still alive after four seconds, so the
        ' test passes only if the program has not crashed or quit on start; it is then killed so
        ' it does not outlive the test.
        Dim running As Boolean = Not program.WaitForExit(4000)
        If running Then program.Kill()
        Assert.True(running)
    End Sub

    <Fact>
    Public Sub ChoosingTheTableNamesTheNumberField()
        Using form As New Form1
            ' Setting Checked raises the radio button's change handlers, so the label is read
            ' after the form has reacted without the form being shown.
            form.RadioButton2.Checked = True
            Assert.Equal(" TG-Nummer", form.Label3.Text)
            form.RadioButton1.Checked = True
            Assert.Equal("Ma-Nr", form.Label3.Text)
        End Using
    End Sub
End Class

' Each test starts the SQL Server stand-in on a free port over a database made from edoka.sql.
Public Class DatabaseTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so each test gets its own folder,
    ''' database, server and form.
    ''' </summary>
    ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ReadOnly db As String = Path.Combine(folder, "edoka.db")
    ReadOnly server As Process
    ReadOnly form As New Form1

    Public Sub New()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(folder)
        Using connection As New SqliteConnection("Data Source=" & db)
            connection.Open()
            Dim command As New SqliteCommand(File.ReadAllText(Path.Combine(here, "edoka.sql")), connection)
            command.ExecuteNonQuery()
            ' Entries 1 and 2 belong to number 7 in edk_log, and entry 3 belongs to number 8, so
            ' only two rows should be listed for 7. Entry 4 is the only row in edk_data.
            command.CommandText = "insert into edk_log values (1, 7, '2024-01-02 10:00:00', @first);" &
                "insert into edk_log values (2, 7, '2024-03-04 11:30:00', @second);" &
                "insert into edk_log values (3, 8, '2024-05-06 12:00:00', @first);" &
                "insert into edk_data values (4, 7, '2024-07-08 09:00:00', @second)"
            ' The XML goes in as UTF-8 bytes, so the server sends it back as varbinary(max).
            command.Parameters.AddWithValue("@first", Text.Encoding.UTF8.GetBytes("<edk>first</edk>"))
            command.Parameters.AddWithValue("@second", Text.Encoding.UTF8.GetBytes("<edk>second</edk>"))
            command.ExecuteNonQuery()
        End Using
        ' Binding to port 0 lets the system pick a free port, which is read back and released so
        ' the server can bind to it.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(here, "SqlServer.exe"), port, db)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Waiting for the server's "Listening" line makes sure the form does not connect before
        ' the listener has started.
        server.StandardOutput.ReadLine()
        ' With a pool of one connection, a click that leaves its connection open makes the next time out.
        form.txtConnstring.Text = "data source=127.0.0.1," & port & ";initial catalog=edoka;user id=sa;password=test;max pool size=1;connect timeout=2"
        form.TxtTempDir.Text = folder
        form.txtMaNr.Text = "7"
        form.RadioButton1.Checked = True
    End Sub

    ''' <summary>
    ''' The server is killed before the folder is deleted because the database it serves lives
    ''' inside that folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        server.Kill()
        Directory.Delete(folder, True)
    End Sub

    Sub Click(ByVal control As Control)
        ' OnClick is protected, so it is called through reflection to run the control's Click
        ' handlers on a form that is never shown.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub AuslesenListsTheEntriesOfTheNumberNewestFirst()
        Click(form.Button1)
        ' Entries are listed by date, newest first: entry 2 from March comes before entry 1 from
        ' January, and entry 3 is missing because it belongs to number 8.
        Assert.Equal({"2 - " & #3/4/2024 11:30:00 AM#, "1 - " & #1/2/2024 10:00:00 AM#}, form.ListBox1.Items.Cast(Of String)())
        form.RadioButton2.Checked = True
        Click(form.Button1)
        Assert.Equal({"4 - " & #7/8/2024 9:00:00 AM#}, form.ListBox1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ClickingAnEntryWritesAndShowsItsXmldata()
        Click(form.Button1)
        ' With nothing selected yet, a click on the list must neither write edkfile.txt nor show
        ' any text.
        Click(form.ListBox1)
        Assert.False(File.Exists(Path.Combine(folder, "edkfile.txt")))
        Assert.Equal("", form.RichTextBox1.Text)
        ' Index 1 holds entry 1, the older of the two, whose data is the first XML.
        form.ListBox1.SelectedIndex = 1
        Click(form.ListBox1)
        Assert.Equal("<edk>first</edk>", File.ReadAllText(Path.Combine(folder, "edkfile.txt")))
        Assert.Equal("<edk>first</edk>", form.RichTextBox1.Text)
        ' The entry is read from the table it was listed from, whichever option is chosen now.
        form.RadioButton2.Checked = True
        ' Index 0 of the edk_log listing is entry 2, so its second XML shows up even though
        ' edk_data is the table chosen now.
        form.ListBox1.SelectedIndex = 0
        Click(form.ListBox1)
        Assert.Equal("<edk>second</edk>", form.RichTextBox1.Text)
        ' An entry deleted since it was listed changes nothing.
        Using connection As New SqliteConnection("Data Source=" & db)
            connection.Open()
            Dim command As New SqliteCommand("delete from edk_log where rowid = 1", connection)
            command.ExecuteNonQuery()
        End Using
        form.ListBox1.SelectedIndex = 1
        Click(form.ListBox1)
        Assert.Equal("<edk>second</edk>", form.RichTextBox1.Text)
    End Sub
End Class
