' Appends timestamped text to a log file and can clear or read that file back. LogFilePath is the
' shared state: Write and WriteConversionLog fall back to a default path when it is Nothing, but
' Reset and Read use it as is, so it must be set by the caller or by an earlier write. Each write
' opens the file in append mode and closes it again. Failures surface as exceptions: Write shows a
' message box and rethrows, while the others wrap the message in a new Exception.
Imports System
Imports System.Text
Imports System.IO
Imports System.Windows.Forms

Public Class Logger

    ''' <summary>
    ''' StreamWriter does not create folders, so the Logs\System directory under the application
    ''' base must already exist for the default path to work.
    ''' </summary>
    Private defaultLogFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", "System", "180To210_DataConversionLog.txt")
    Public Property LogFilePath() As String

    Private m_isEnableDebugMode As Boolean = False

    ''' <summary>
    ''' Gets/Sets the EnableDebugMode flag.  If enabled, Debug file will contain extra information. It should be disabled before exporting production version.
    ''' </summary>
    ''' <value>IsEnableDebugMode</value>
    ''' <returns></returns>
    Public Property IsEnableDebugMode() As Boolean

        Get
            Return m_isEnableDebugMode
        End Get
        Set(value As Boolean)
            m_isEnableDebugMode = value
        End Set
    End Property


    Public Sub Write(ByVal moduleName As String, ByVal MessageString As String, Optional ByVal ForceToEnableDebugWrite As Boolean = False)

        Dim builder As New StringBuilder()

        If String.IsNullOrEmpty(MessageString) Then Return

        ' Writes when either flag is set; for example, with debug mode off and
        ' ForceToEnableDebugWrite True the entry is still logged.
        If (Not Me.IsEnableDebugMode And Not ForceToEnableDebugWrite) Then
            Return
        End If

        Try

            If (LogFilePath Is Nothing) Then
                LogFilePath = Me.defaultLogFile
            End If


            Using writer As New StreamWriter(LogFilePath, True)

                builder.AppendLine("------------------------------------------------------------------")
                builder.AppendLine(DateTime.Now)
                builder.AppendLine(moduleName)
                builder.AppendLine(MessageString)
                builder.AppendLine("")
                ' The builder already ends with a newline and WriteLine adds one more, leaving
                ' blank lines between entries.
                writer.WriteLine(builder.ToString())
            End Using

        Catch ex As Exception

            MessageBox.Show(String.Format("Problem found writing log {0}", ex.Message.ToString()))
            Throw ex

        End Try


    End Sub

    ''' <summary>
    ''' Unlike Write, this ignores the debug flag and writes one line of the form timestamp |
    ''' message.
    ''' </summary>
    Public Sub WriteConversionLog(ByVal MessageString As String)

        Dim builder As New StringBuilder()

        If String.IsNullOrEmpty(MessageString) Then Return


        Try


            If (LogFilePath Is Nothing) Then LogFilePath = Me.defaultLogFile


            Using writer1 As New StreamWriter(LogFilePath, True)

                builder.Append(String.Format("{0}   |  {1}", DateTime.Now, MessageString))

                writer1.WriteLine(builder.ToString())
            End Using

        Catch ex As Exception

            ' Only the original message text is kept; the caught exception is not attached as the
            ' inner exception.
            Throw New Exception(String.Format("Problem found writing Conversion Log {0}", ex.Message.ToString()))


        End Try

    End Sub


    ''' <summary>
    ''' Deletes and recreates the file so that it holds only a newline; a Nothing LogFilePath makes
    ''' the FileInfo constructor throw, which is rewrapped below.
    ''' </summary>
    Public Sub Reset()
        Dim writer As StreamWriter = Nothing
        Dim logFile As FileInfo = Nothing

        Try
            logFile = New FileInfo(Me.LogFilePath)

            If logFile.Exists Then
                File.Delete(Me.LogFilePath)
            End If

            ' Disposing the writer in Finally also closes the FileStream it wraps, so the file is
            ' released even when the write fails.
            writer = New StreamWriter(File.Open(Me.LogFilePath, System.IO.FileMode.OpenOrCreate))
            writer.WriteLine("")

        Catch ex As Exception
            Throw New Exception(String.Format("Problem found in Logger.Reset {0}", ex.Message.ToString()))
        Finally
            If writer IsNot Nothing Then
                writer.Dispose()
            End If

        End Try
    End Sub

    Public Function Read() As String
        Dim lines = New StringBuilder("")

        Try
            ' File.Exists returns False for a Nothing path, so an unset path yields the message
            ' text rather than an error.
            If (File.Exists(Me.LogFilePath)) Then
                Using reader = New StreamReader(Me.LogFilePath)

                    ' Peek returns -1 at end of stream; each line is re-terminated with
                    ' Environment.NewLine, so the result ends with a newline.
                    While (Not reader.Peek() = -1)
                        lines.Append(reader.ReadLine() & Environment.NewLine)
                    End While
                End Using
            Else
                lines.Append("Import Log file was not created.")
            End If

            Return lines.ToString()

        Catch ex As Exception
            Throw New Exception(String.Format("Problem found in Logger.Read {0}", ex.Message))
        End Try
    End Function


End Class
