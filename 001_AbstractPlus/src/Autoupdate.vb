' Decides when an automatic update check is due, and starts the separate updater program.
' IsTimeToAutoUpdate first asks IsNewInstall, which checks the shared data manager for users. Only
' when a user exists does it compare the elapsed whole days with the interval. ApplyAutoupdate
' launches AbstractPlus.Autoupdate.exe and waits for it to become idle.
Imports AbstractPlus.Utility
Imports AbstractPlus.DAL

Public Class Autoupdate
    ''' <summary>
    ''' The interval is in days, and 0 turns the check off. Elapsed days must be strictly greater
    ''' than the interval: with interval 7, a check 7 days 23 hours ago gives 7 and returns False,
    ''' while 8 days returns True.
    ''' </summary>
    Public Function IsTimeToAutoUpdate(ByVal interval As Integer, ByVal lastUpdatedCheckedOn As DateTime) As Boolean
        Try
            ' IsNewInstall stamps LastUpdateChecked with the current time only while no user
            ' exists, so the interval counts from the install.
            If IsNewInstall() Then
                Return False
            End If

            Dim span As TimeSpan = Now.Subtract(lastUpdatedCheckedOn)

            ' Days truncates to whole days. It goes negative when the timestamp is in the future,
            ' and a negative value never exceeds the interval.
            Dim difference As Integer = span.Days

            If interval = 0 Then
                Return False
            ElseIf difference > interval Then
                Return True
            Else : Return False
            End If
            
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in Autoupdate.IsTimeToAutoUpdate", ex.Message, True)
            Throw ex
        End Try
    End Function

    Public Function IsNewInstall() As Boolean
        ' A separate DataManager carrying the four global connections does the save. The user
        ' check uses the shared GlobalVariables.objDatamanager instead.
        Dim objDataMnger As New DataManager
        objDataMnger.conAbsPlus = GlobalVariables.dbConnection.AbsPlus
        objDataMnger.conMaster = GlobalVariables.dbConnection.Master
        objDataMnger.conCustom = GlobalVariables.dbConnection.Custom
        objDataMnger.conLocal = GlobalVariables.dbConnection.Local

        Try
            If GlobalVariables.objDatamanager.IsAnyUserExists() Then
                Return False
            Else
                objDataMnger.SaveAppConfiguration(GlobalVariables.dbConnection.AbsPlus, "LastUpdateChecked", DateTime.Now.ToString(), "date")
                Return True
            End If
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in Autoupdate.IsNewInstall", ex.Message, True)
            Throw ex
        End Try

    End Function

    Public Function ApplyAutoupdate() As Boolean
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo
        Try
            Logger.Log.Write("AbstractPlus\Autoupdate.ApplyAutoupdate", "Starting AbstractPlus.Autoupdate.exe ", False)
            ' The updater path is built from the process working directory, joined as the splash
            ' joins it (Mono finds a program's .config and folder only in a path joined with '/').
            startInfo.FileName = System.IO.Path.Combine(Environment.CurrentDirectory, "AbstractPlus.Autoupdate.exe")
            startInfo.WindowStyle = ProcessWindowStyle.Normal
            ' WaitForInputIdle blocks until the updater's message loop is idle. Any failure here
            ' is logged and shown to the user rather than rethrown.
            Process.Start(startInfo).WaitForInputIdle()

        Catch ex As Exception
            Logger.Log.Write("Problem occurred in Autoupdate.ApplyAutoupdate", ex.Message, True)
            MessageBox.Show(ex.Message, "Applying Auto-update", MessageBoxButtons.OK)
        End Try
    End Function

End Class
