Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
''' <summary>
''' Backup folders.
''' </summary>
Public Class DataBackup
    ''' <summary>
    ''' Backup a single file.
    ''' </summary>
    ''' <param name="DatabaseSourcePath"></param>
    ''' <param name="DatabaseTargetPath"></param>
    ''' <param name="DatabaseFileName"></param>
    Function BackupDatabase(ByVal DatabaseSourcePath As String, ByVal DatabaseTargetPath As String, ByVal DatabaseFileName As String) As Boolean

        ' Seconds are included so repeated runs get distinct names, such as
        ' "data_MM-dd-yyyy_HHmmss.zip". Two runs in the same second overwrite the same zip.
        Dim datePostfix As String = Format(DateTime.Now, "MM-dd-yyyy_HHmmss")
        Dim fileName As String
        fileName = Path.GetFileNameWithoutExtension(DatabaseFileName) + "_" + datePostfix + ".zip"
        'initialize crap
        Dim z As ZipOutputStream = Nothing
        Dim localPath As String = String.Empty
        Dim copiedPath As String = String.Empty
        Dim entry As ZipEntry = Nothing
        Dim fs As FileStream = Nothing
        Dim completed As Boolean = False
        Dim zipFolderName As String = "Abs-" & Date.Now().Day & "-" & Date.Now().Month & "-" & Date.Now().Year

        Try
            ' Connections are closed first so the database file is not held open while it is
            ' copied.
            If dbConn.AbsPlus.State = ConnectionState.Open Then
                dbConn.AbsPlus.Close()
            End If
            If dbConn.Custom.State = ConnectionState.Open Then
                dbConn.Custom.Close()
            End If
            If dbConn.Master.State = ConnectionState.Open Then
                dbConn.Master.Close()
            End If
            If dbConn.Local.State = ConnectionState.Open Then
                dbConn.Local.Close()
            End If

            My.Application.DoEvents()

            'create our zip file
            z = New ZipOutputStream(File.Create(Path.Combine(DatabaseTargetPath, fileName)))

            'grab the string for our current path to local file
            localPath = Path.Combine(DatabaseSourcePath, DatabaseFileName)

            'grab the string for our current path to copied file
            copiedPath = Path.Combine(DatabaseTargetPath, Path.GetFileNameWithoutExtension(DatabaseFileName) + "_" + datePostfix + Path.GetExtension(DatabaseFileName))
            'if the file already exists in our backup folder, lets kill it
            If Not String.IsNullOrEmpty(Dir(copiedPath)) Then
                ' File.Copy does not overwrite, so an existing copy would make it throw.
                Kill(copiedPath)
            End If

            'set our compression level
            'NOTE: this level has to be set to work properly and is based on
            'the values provided inside the following 9 Level settings
            ' 9 = highest compression, lowest speed
            ' 0 = no compression, highest speed
            z.SetLevel(5)

            ' The entry uses the original file name, so the timestamp appears only in the zip
            ' name.
            entry = New ZipEntry(Name:=IO.Path.GetFileName(localPath))

            'copy file & get stream
            File.Copy(localPath, copiedPath)
            fs = IO.File.OpenRead(copiedPath)

            'new buffer equivalent to the length of file
            Dim buffer As Byte() = New Byte(fs.Length - 1) {}

            'grab our file
            Dim offset As Integer = 0
            While offset < buffer.Length
                Dim bytesRead As Integer = fs.Read(buffer, offset, buffer.Length - offset)
                If bytesRead = 0 Then
                    Throw New EndOfStreamException()
                End If
                offset += bytesRead
            End While

            entry.DateTime = DateTime.Now

            ' The whole file is read into memory, so its length sets the entry size.
            entry.Size = fs.Length
            z.PutNextEntry(entry)
            z.Write(buffer, 0, buffer.Length)

            ' Failures are logged and rethrown, so this never returns False.
            completed = True
            Return True
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\DataBackup.DataBackup" & vbNewLine & ex.ToString, True, False)
            Throw
        Finally
            'close the stream
            If fs IsNot Nothing Then
                ' This must close before the copy is deleted below, or the delete fails.
                fs.Close()
            End If
            If z IsNot Nothing Then
                ' This also runs after a failure, so a partial zip can remain in the target
                ' folder.
                Try
                    z.Finish()
                Catch finishEx As Exception When Not completed
                    ' An earlier error is already propagating; keep it as the one reported.
                Finally
                    Try
                        z.Close()
                    Catch closeEx As Exception When Not completed
                        ' An earlier error is already propagating; keep it as the one reported.
                    End Try
                End Try
            End If
            'kill the file we copied above
            If Not String.IsNullOrEmpty(copiedPath) Then
                ' The copy is only a temporary source for the zip and is removed whether or not
                ' the backup succeeded.
                File.Delete(copiedPath)
            End If
        End Try
    End Function

End Class
