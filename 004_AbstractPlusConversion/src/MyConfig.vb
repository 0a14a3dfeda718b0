' Keeps program options as name/value rows in one DataSet that lasts as long as the module.
' Initialize loads that DataSet from an XML file. GetOption and SetOption read and change rows of
' its ConfigValues table in memory, and Store writes the whole DataSet back, so changes persist
' only after Store. Every method passes a failure to log.Write and then rethrows it.
Imports System.IO

Module MyConfig
    ''' <summary>
    ''' Last path given to Initialize or to Store(ConfigFile); the parameterless Store writes to
    ''' this path.
    ''' </summary>
    Private mConfigFileName As String

    Public ReadOnly Property ConfigFileName() As String
        Get
            Return mConfigFileName
        End Get
    End Property

    Dim DSoptions As New DataSet("ConfigOpt")

    Public Function Initialize(ConfigFile As String) As DataTable
        Try
            mConfigFileName = ConfigFile
            If File.Exists(ConfigFile) Then
                ' ReadXml merges into whatever DSoptions already holds, so repeated calls add to
                ' the existing tables and rows.
                DSoptions.ReadXml(ConfigFile)
            Else
                Dim dt As New DataTable("ConfigValues")
                dt.Columns.Add("OptionName", System.Type.GetType("System.String"))
                dt.Columns.Add("OptionValue", System.Type.GetType("System.String"))
                DSoptions.Tables.Add(dt)
                ' The empty ConfigValues table is added before the throw, so after this exception
                ' callers can still use SetOption and Store to create the file.
                Throw New System.Exception("Could not find Configuration file")
            End If
            ' Returns the first table read, which is ConfigValues only when that table comes first
            ' in the file.
            Return DSoptions.Tables(0)
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\MyConfig.Initialize", ex.Message, True)
            Throw ex
        End Try
    End Function

    Public Sub Store()
        Try
            Store(mConfigFileName)
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\MyConfig.Store", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Public Sub Store(ConfigFile As String)
        Try
            mConfigFileName = ConfigFile
            DSoptions.WriteXml(ConfigFile)
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\MyConfig.Store", ex.Message, True)
            Throw ex
        End Try
    End Sub

    Public Function GetOption(OptionName As String) As String
        Dim strOptionValue As String = String.Empty
        Dim dv As New DataView

        Try
            Dim tables As DataTableCollection = DSoptions.Tables
            dv = tables("ConfigValues").DefaultView
            ' The filter is an exact name match: the first matching row wins, and no match gives
            ' an empty string. The filter stays on the shared DefaultView until the next call
            ' replaces it.
            dv.RowFilter = "OptionName='" & OptionName & "'"
            If dv.Count > 0 Then
                strOptionValue = Convert.ToString(dv.Item(0)("OptionValue"))
            Else
                strOptionValue = ""
            End If
            Return strOptionValue
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\MyConfig.GetOption", ex.Message, True)

            Throw ex
        End Try
    End Function

    Public Sub SetOption(OptionName As String, OptionValue As String)
        Dim dv As DataView
        Dim tables As DataTableCollection
        Try
            tables = DSoptions.Tables
            dv = tables("ConfigValues").DefaultView
            dv.RowFilter = "OptionName='" & OptionName & "'"
            ' A name that is already present is updated in its first row; only an unknown name is
            ' appended, so SetOption adds no second row for a name it can find.
            If dv.Count > 0 Then
                dv.Item(0)("OptionValue") = OptionValue
            Else
                Dim dr As DataRow = DSoptions.Tables("ConfigValues").NewRow
                dr("OptionName") = OptionName
                dr("OptionValue") = OptionValue
                DSoptions.Tables("ConfigValues").Rows.Add(dr)
            End If
        Catch ex As Exception
            log.Write("AbstractPlus.Conversion\MyConfig.SetOption", ex.Message, True)
            Throw ex
        End Try
    End Sub
End Module
