''' <summary>
''' Makes a temporary folder holding the program's databases (AbsPlus.mdb, Custom.mdb,
''' Master.mdb, Local.mdb, Audit.mdb), each written with the sqlite3 tool from the script that
''' ships in 001_AbstractPlus/src/Databases, and a MyConfig.cfg naming that folder.
''' </summary>
Public Module TestDatabases

    Public ReadOnly Names As String() = {"AbsPlus", "Custom", "Master", "Local", "Audit"}

    ''' <summary>The folder of the shipped scripts, found upward from the test assembly.</summary>
    Public ReadOnly Property ScriptFolder As String
        Get
            Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While dir IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(dir.FullName, "001_AbstractPlus", "src", "Databases"))
                dir = dir.Parent
            End While
            If dir Is Nothing Then Throw New DirectoryNotFoundException("001_AbstractPlus/src/Databases")
            Return Path.Combine(dir.FullName, "001_AbstractPlus", "src", "Databases")
        End Get
    End Property

    ''' <summary>A new folder with every database and MyConfig.cfg; returns its path.</summary>
    Public Function Create() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "AbstractPlusDb_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For Each name As String In Names
            Make(Path.Combine(ScriptFolder, name & ".sql"), Path.Combine(folder, name & ".mdb"))
        Next
        WriteConfig(Path.Combine(folder, "MyConfig.cfg"), folder)
        Return folder
    End Function

    ''' <summary>Writes a database file from an SQL script with the sqlite3 tool.</summary>
    Public Sub Make(script As String, file As String)
        Dim info As New ProcessStartInfo("sqlite3", "-bail """ & file & """ "".read '" & script.Replace("'", "''") & "'""") With {
            .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim err As String = p.StandardError.ReadToEnd()
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("sqlite3 " & script & ": " & err)
        End Using
    End Sub

    ''' <summary>A MyConfig.cfg (DataSet ConfigOpt, table ConfigValues) whose database path is folder.</summary>
    Public Sub WriteConfig(configFile As String, folder As String)
        Dim text As String = IO.File.ReadAllText(Path.Combine(ScriptFolder, "..", "MyConfig.cfg"))
        text = text.Replace("<OptionValue>Data</OptionValue>", "<OptionValue>" & folder & "</OptionValue>")
        IO.File.WriteAllText(configFile, text)
    End Sub

    ''' <summary>The Jet connection string the program builds for one of the databases.</summary>
    Public Function ConnectionString(folder As String, name As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Path.Combine(folder, name & ".mdb") & "; Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;"
    End Function

End Module
