''' <summary>What the VB tests share: the SQL Server stand-in, waiting, and answering dialogs.</summary>
Public Module TestSupport
    ''' <summary>The project's root, the folder that holds FR.sln.</summary>
    Public Function RepoRoot() As String
        ' Walks up from the test binaries' folder until one holds FR.sln, so the tests must run
        ' from somewhere below that folder. The trailing "/" is trimmed because GetDirectoryName
        ' of a path ending in a separator returns the same folder, and the loop would never move
        ' up.
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(root, "FR.sln"))
            root = IO.Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Return root
    End Function

    ''' <summary>
    ''' Binding port 0 lets the OS pick a free port; the port is read and then released. Another
    ''' process could take it before the caller binds it.
    ''' </summary>
    Public Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>Starts the SQL Server stand-in on a free port with a new database file.</summary>
    Public Function StartSqlStandIn(ByRef conn As String) As Process
        Dim port As Integer = FreePort()
        ' A new database file for each call, so tests never share data.
        Dim db As String = IO.Path.Combine(IO.Path.GetTempPath(), "mcu-" & Guid.NewGuid().ToString("N") & ".db")
        Dim sql As Process = Process.Start(New ProcessStartInfo("dotnet", """" & IO.Path.Combine(RepoRoot(), "stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll") & """ --port " & port & " --db " & db) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        sql.StandardOutput.ReadLine()
        conn = "Data Source=127.0.0.1," & port & ";Initial Catalog=MCU;User ID=sa;Password=sa;"
        Return sql
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing if there are no rows. The connection
    ''' is closed even when the query throws.
    ''' </summary>
    Public Function ExecSql(conn As String, q As String) As Object
        Dim cn As New SqlClient.SqlConnection(conn)
        cn.Open()
        Try
            Return New SqlClient.SqlCommand(q, cn).ExecuteScalar()
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>Waits until the condition holds, 20 s at most.</summary>
    Public Sub WaitFor(cond As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(20)
        ' Checks the condition every 100 ms on the calling thread and throws TimeoutException once
        ' 20 seconds have passed.
        Do Until cond()
            If Now > until Then Throw New TimeoutException()
            Threading.Thread.Sleep(100)
        Loop
    End Sub
    ''' <summary>
    ''' Runs a user's action on the form's thread and answers the dialog it opens: input boxes get
    ''' the text given, message boxes Yes or OK. Returns the message box's caption and text.
    ''' </summary>
    Public Function Dialog(owner As Form, act As Action, Optional input As String = Nothing) As String
        ' BeginInvoke lets the action open a modal dialog without blocking this thread. The check
        ' below then runs on the form's thread and handles the first visible form other than
        ' owner. A form with a private msgbox_text field counts as a message box; any other modal
        ' form counts as an input box.
        owner.BeginInvoke(act)
        Dim said As String = Nothing
        WaitFor(Function() owner.Invoke(New Func(Of Boolean)(Function()
                                       For Each f As Form In Application.OpenForms
                                           Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           If f Is owner OrElse Not f.Visible OrElse Not (f.Modal Or text IsNot Nothing) Then Continue For
                                           If text IsNot Nothing Then
                                               said = f.Text & "|" & text.GetValue(f)
                                               Dim buttons As MessageBoxButtons = f.GetType().GetField("msgbox_buttons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                                               ' Answers Yes when the box offers Yes and No, and OK
                                               ' otherwise.
                                               f.DialogResult = If(buttons = MessageBoxButtons.YesNo Or buttons = MessageBoxButtons.YesNoCancel, DialogResult.Yes, DialogResult.OK)
                                           Else
                                               Dim box As TextBox = f.Controls.OfType(Of TextBox).FirstOrDefault()
                                               If box IsNot Nothing Then box.Text = input
                                               said = "input"
                                               ' Clicking the AcceptButton runs its handler, as a
                                               ' user's click would; without one the form is closed
                                               ' with OK.
                                               If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.DialogResult = DialogResult.OK
                                           End If
                                           Return True
                                       Next
                                       Return False
                                   End Function)))
        Return said
    End Function
End Module
