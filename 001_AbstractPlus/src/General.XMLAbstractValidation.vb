' Provides helpers for abstracts: a blank test for character arrays, a copy of one data item's
' value into another, and a check of an XML abstract file. The XML check loads the dictionaries
' into one NAACCRDictionary and reads the file patient by patient and tumor by tumor through the
' navigator. It writes non-warning validation errors to a log file under the log folder and stops
' at the first patient that has any. The caller gets the file's version, record type and tumor
' count through the ByRef argument whatever the outcome.
Imports System.IO
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.Utility
Imports AbstractPlus.BLL
Imports AbstractPlus.InterOp

Partial Module General
#Region " Function"
    ''' <summary>
    ''' Only the space character counts as blank, so a tab returns False. An empty array returns
    ''' True because the loop never runs. A Nothing array fails on Length, and that failure is
    ''' logged and rethrown.
    ''' </summary>
    Public Function isBlank(ByVal inval() As Char) As Boolean
        Dim ix As Integer
        Try
            For ix = 0 To inval.Length - 1
                If Not inval(ix) = " " Then Return False

            Next

            Return True

        Catch ex As Exception
            Logger.Log.Write("Problem occurred in General.isBlank", ex.Message, True)

            Throw ex

        End Try

    End Function

    Public Function CopyValueFromDataItem(NAACCRItemNumber1 As Integer, NAACCRItemNumber2 As Integer) As Boolean
        Try
            ' The value read for the first item number is handed to CopyDataItemValu with the
            ' second item number, both passed as strings.
            Abstract.CopyDataItemValu(GetAbstractValues(CStr(NAACCRItemNumber1), True, True), CStr(NAACCRItemNumber2), False, True, "")

            ' The result is True whenever no exception occurs; a failure is rethrown rather than
            ' reported as False.
            Return True
        Catch ex As Exception
            Logger.Log.Write("Problem occurred in General.MappRxHospToRxSumm", ex.Message, True)

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Validating XML File 
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="importFileInfo"></param>
    ''' <returns></returns>
    Public Function IsValidXMLAbstract(ByVal fileName As String, ByRef importFileInfo As AbstractPlus.Common.AbstractFile) As Boolean
        Dim dicAbstractItems As XMLExchangePlus.NAACCRDictionary = New XMLExchangePlus.NAACCRDictionary()
        Dim regXmlNav As XMLExchangePlus.RegistryPlusXmlNavigator
        Dim errors As List(Of XMLExchangePlus.ValidationError)
        Dim iTumors As Integer = 0
        Dim iPatient As Integer = 0
        Dim logFolder As String

        Dim _abstractFile As AbstractPlus.Common.AbstractFile = New AbstractPlus.Common.AbstractFile()
        Dim m_Stream As FileStream = Nothing
        Try
            logFolder = AbstractPlus.Common.FileFolderPath.LogFolderPath
            ' Create empties an existing file, so no text of an earlier run is left after this one's.
            m_Stream = New FileStream(Path.Combine(logFolder, "System", "XMLValidationErrors.txt"), FileMode.Create)

            'Load base and Update user and Registryplus dictionary
            dicAbstractItems.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictCurrentFilename, True, AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename, AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename)

            ' Reading FIle and fill the current items with records in the XML file.
            ' ------------------------------------------------------------------------------------------------
            For Each dicitem In dicAbstractItems._dictionaryItems
                ' Each dictionary item is marked Selected before the navigator is built from this
                ' dictionary at the next step.
                dicitem.Value.Selected = True
            Next

            regXmlNav = New XMLExchangePlus.RegistryPlusXmlNavigator(dicAbstractItems, fileName)

            ' Version and record type are copied as soon as the navigator opens the file, so they
            ' reach the caller even when validation later fails.
            _abstractFile.NAACCRVersion = regXmlNav.NaaccrVersion.ToString()
            _abstractFile.RecordType = regXmlNav.RecordType.ToString()
            _abstractFile.RegistryType = ""

            ' Leaving this Using block, including through the Return inside it, closes the writer.
            ' The Finally also disposes the stream when a failure happens before this point.
            Using xx As StreamWriter = New StreamWriter(m_Stream, System.Text.Encoding.UTF8, 512)
                While regXmlNav.NextPatient()
                    ' The error list starts fresh for each patient, but iTumors is never reset, so
                    ' the logged tumor index is a running total: a first patient with two tumors
                    ' and a second with one log 2, then 3.
                    errors = New List(Of XMLExchangePlus.ValidationError)()
                    iPatient += 1
                    While regXmlNav.NextTumor()
                        iTumors += 1
                        errors.AddRange(regXmlNav.Validate())
                    End While

                    xx.Write($"Patient Index: {iPatient}\t Tumor Index: {iTumors}")


                    Dim i = 0
                    For Each err As XMLExchangePlus.ValidationError In errors
                        ' Warnings are neither written nor numbered. A patient with one warning
                        ' and two errors writes entries 1 and 2 and ends with i = 2.
                        If err.ErrorType <> XMLExchangePlus.ErrType.Warning Then
                            i += 1
                            Dim str As String

                            If err.Item Is Nothing Then 'is a structure error
                                str = $"{i}\t | Error Type: {err.ErrorType.ToString()} | Error Message: {err.Message}"
                            Else
                                str = $"{i}\t NAACCR ID: {err.Item.NaaccrId} | Error Type: {err.ErrorType.ToString()} | Error Message: {err.Message}"

                            End If

                            xx.Write(str)


                        End If

                    Next

                    _abstractFile.TotalTumorAbstract = iTumors

                    ' One non-warning error in a patient returns False at once, so later patients
                    ' are not validated.
                    If i > 0 Then
                        Windows.Forms.MessageBox.Show($"XML Abstracts has errrors. Please read Error log file{Environment.NewLine}{System.IO.Path.Combine(logFolder, "System", "XMLValidationErrors.txt")}")
                        Return False
                    End If

                End While
            End Using

            Return True

        Catch ex As Exception
            Logger.Log.Write("Problem occurred in General.IsXMLFile", ex.Message, True)
            ' Unlike the other helpers, this one turns an exception into a False result instead of
            ' rethrowing it.
            Return False
        Finally
            ' This runs on every exit path, so the caller always receives the partly filled
            ' AbstractFile.
            importFileInfo = _abstractFile
            If Not m_Stream Is Nothing Then
                m_Stream.Dispose()
            End If
        End Try


    End Function

#End Region

End Module
