Option Explicit On
Module ClientManage
    Public cnn As SqlClient.SqlConnection
    Public sqlConnStr As String
    Public old_userdata1 As String
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias _
        "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, _
        ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias _
        "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Reads a key of Config.ini beside the program (or lpFileName), or writes it when bWrite is
    ''' set and the value differs; reading an empty key with a default writes the default.
    ''' </summary>
    Public Function RWStr2INI(ByVal lpAppName As String, ByVal lpKeyName As String, Optional ByVal NewValOrDefVal As String = "", _
                              Optional ByVal bWrite As Boolean = False, Optional ByVal lpFileName As String = "") As String
        If lpFileName = "" Then lpFileName = Application.StartupPath & "\Config.ini"
        Dim x As String = New String(Chr(0), 500)
        Try
            ' A copy of the file name is passed: Visual Basic hands a Declare's ByVal String back into
            ' the variable passed, cut short where the path is not ASCII.
            If GetPrivateProfileString(lpAppName, lpKeyName, "", x, x.Length, lpFileName.Clone) > 0 Then
                x = Left$(x, InStr(x, Chr(0)) - 1)
            Else
                x = ""
            End If
            If (bWrite And x <> NewValOrDefVal) Or (x.Length = 0 And NewValOrDefVal.Length > 0) Then
                WritePrivateProfileString(lpAppName, lpKeyName, NewValOrDefVal, lpFileName.Clone)
                Return NewValOrDefVal
            End If
            Return x
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ' The program a process runs: under Mono every program's process is mono, so its command line
    ' tells them apart: mono runs the first of its arguments that is not one of its options.
    Private Function ProgramOf(ByVal p As Process) As String
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Dim args() As String = IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(Chr(0))
                If Not IO.Path.GetFileName(args(0)).StartsWith("mono") Then Return args(0)
                Return args.Skip(1).First(Function(a) Not a.StartsWith("-"))
            End If
            Return p.MainModule.FileName
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>Another running FRClient, or Nothing.</summary>
    Public Function RunningInstance() As Process
        Dim current As Process = Process.GetCurrentProcess()
        Dim exe As String = IO.Path.GetFileName(Application.ExecutablePath)
        ' Mono names its own process after the program and the others mono-sgen, so every process
        ' is looked at.
        For Each p As Process In Process.GetProcesses()
            If p.Id <> current.Id AndAlso IO.Path.GetFileName(ProgramOf(p)) = exe Then Return p
        Next
        Return Nothing
    End Function

    ''' <summary>Brings the running FRClient forward.</summary>
    Public Sub HandleRunningInstance(ByVal instance As Process)
        Try
            AppActivate(instance.Id)
        Catch ex As Exception
        End Try
    End Sub
End Module
