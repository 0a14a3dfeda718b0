' Wraps the settings of one edit set, but almost every property reads and writes straight through
' to the shared EdSet, so instances keep little state of their own. The edit, exception and field
' collections are held locally, and the field list is copied from arFldList on first read. Update
' sends each edit's option through EE_EditOptions first and then calls EE_UpdateRecord once, in
' that order.
Imports System.Runtime.InteropServices
Imports LorraNo.Edits

Namespace LorraNo.Edits
''' <summary>
''' Serialization carries only the fields declared in this class; values behind the forwarding
''' properties live in EdSet and are not stored in an instance.
''' </summary>
<Serializable()> _
Public Class EditSet

    ''' <summary>
    ''' Starts as Nothing, so Edits returns Nothing until a collection is assigned to it.
    ''' </summary>
    Dim m_colEdits As Collection
    Dim m_colEditExceptions As New Collection

    ''' <summary>
    ''' Cache that stays Nothing until EditFields is first read.
    ''' </summary>
    Dim m_colEditFields As Collection

    ''' <summary>
    ''' The only setting held per instance rather than forwarded to EdSet.
    ''' </summary>
    Dim bSuppressInit As Boolean

    Public Property SuppressInit() As Boolean
        Get
            SuppressInit = bSuppressInit
        End Get
        Set(ByVal bNewValue As Boolean)
            bSuppressInit = bNewValue
        End Set
    End Property

    ''' <summary>
    ''' Update passes this value as the first argument to EE_EditOptions.
    ''' </summary>
    Public Property handle() As Integer
        Get
            handle = EdSet.Handle
        End Get
        Set(ByVal iNewValue As Integer)
            EdSet.Handle = iNewValue
        End Set
    End Property

    Public ReadOnly Property EditsetList() As Collection
        Get
            ' Int16 counter, so an upper bound above 32767 would overflow.
            Dim lCtr As Int16
            ' A new Collection is built on each read, so adding to or removing from it does not
            ' change EdSet.EditsetList.
            Dim col As New Collection

            ' Starts at index 1, so element 0 of EdSet.EditsetList is left out, and an array
            ' holding only element 0 gives an empty collection.
            For lCtr = 1 To UBound(EdSet.EditsetList)
                col.Add(EdSet.EditsetList(lCtr))
            Next

            EditsetList = col
        End Get
    End Property

    Public Property AppDefault() As String
        Get
            AppDefault = EdSet.AppDefault
        End Get
        Set(ByVal Value As String)
            EdSet.AppDefault = Value
        End Set
    End Property

    Public Property DebugEdit() As String
        Get
            DebugEdit = EdSet.DebugEdit
        End Get
        Set(ByVal Value As String)
            EdSet.DebugEdit = Value
        End Set
    End Property
    Public Property LastRunOption() As Int16
        Get
            LastRunOption = EdSet.LastRunOption
        End Get
        Set(ByVal Value As Int16)
            EdSet.LastRunOption = Value
        End Set
    End Property
    Public Property EditSetName() As String
        Get
            EditSetName = EdSet.EditSetName
        End Get
        Set(ByVal Value As String)
            EdSet.EditSetName = Value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            DisplayName = EdSet.DisplayName
        End Get
        Set(ByVal Value As String)
            EdSet.DisplayName = Value
        End Set
    End Property
    Public Property ConfigName() As String
        Get
            ConfigName = EdSet.ConfigName
        End Get
        Set(ByVal Value As String)
            EdSet.ConfigName = Value
        End Set
    End Property
    Public Property LastField() As String
        Get
            LastField = EdSet.LastField
        End Get
        Set(ByVal Value As String)
            EdSet.LastField = Value
        End Set
    End Property
    Public Property RunOnOpen() As Boolean
        Get
            RunOnOpen = EdSet.RunOnOpen
        End Get
        Set(ByVal Value As Boolean)
            EdSet.RunOnOpen = Value
        End Set
    End Property

    Public Property RunOnSave() As Boolean
        Get
            RunOnSave = EdSet.RunOnSave
        End Get
        Set(ByVal Value As Boolean)
            EdSet.RunOnSave = Value
        End Set
    End Property
    Public Property RunSingle() As Boolean
        Get
            RunSingle = EdSet.RunSingle
        End Get
        Set(ByVal Value As Boolean)
            EdSet.RunSingle = Value
        End Set
    End Property
    Public Property RunMulti() As Boolean
        Get
            RunMulti = EdSet.RunMulti
        End Get
        Set(ByVal Value As Boolean)
            EdSet.RunMulti = Value
        End Set
    End Property
    Public Property RunOnMove() As Boolean
        Get
            RunOnMove = EdSet.RunOnMove
        End Get
        Set(ByVal Value As Boolean)
            EdSet.RunOnMove = Value
        End Set
    End Property
    Public Property IsDefault() As Boolean
        Get
            IsDefault = EdSet.IsDefault
        End Get
        Set(ByVal Value As Boolean)
            EdSet.IsDefault = Value
        End Set
    End Property
    Public Property ExeOption() As Integer
        Get
            ExeOption = EdSet.ExeOption
        End Get
        Set(ByVal iNewValue As Integer)
            EdSet.ExeOption = iNewValue
        End Set
    End Property
    Public Property CurEditSet() As Integer
        Get
            CurEditSet = EdSet.CurEditSet
        End Get
        Set(ByVal iNewValue As Integer)
            EdSet.CurEditSet = iNewValue
        End Set
    End Property
    Public Property LocalNum() As Integer
        Get
            LocalNum = EdSet.LocalNum
        End Get
        Set(ByVal iNewValue As Integer)
            EdSet.LocalNum = iNewValue
        End Set
    End Property
    ''' <summary>
    ''' Update loops from 1 to this count over g_objEdSet.Edits, so a count above that collection's
    ''' Count makes Item throw there.
    ''' </summary>
    Public Property NumEdits() As Integer
        Get
            NumEdits = EdSet.NumEdits
        End Get
        Set(ByVal iNewValue As Integer)
            EdSet.NumEdits = iNewValue
        End Set
    End Property
    Public Property Unsaved() As Integer
        Get
            Unsaved = EdSet.Unsaved
        End Get
        Set(ByVal iNewValue As Integer)
            EdSet.Unsaved = iNewValue
        End Set
    End Property
    Public Property Edits() As Collection
        Get
            Edits = m_colEdits
        End Get
        Set(ByVal Value As Collection)
            m_colEdits = Value
        End Set
    End Property

    Public Property EditExceptions() As Collection
        Get
            EditExceptions = m_colEditExceptions
        End Get
        Set(ByVal Value As Collection)
            m_colEditExceptions = Value
        End Set
    End Property

    Public ReadOnly Property EditFields() As Collection
        Get
            Dim lCtr As Int16
            Dim cEditField As EditField

            ' Built only once, so later changes to arFldList are not seen, since nothing in this
            ' class resets m_colEditFields.
            If m_colEditFields Is Nothing Then
                m_colEditFields = New Collection

                ' Index 0 of arFldList is skipped. With UBound 3, entries 1 to 3 become three
                ' EditField items, in the same order.
                For lCtr = 1 To UBound(arFldList)
                    cEditField = New EditField()

                    cEditField.fldnum = arFldList(lCtr).fldnum
                    cEditField.handle = arFldList(lCtr).Handle
                    cEditField.length = arFldList(lCtr).Length
                    cEditField.start = arFldList(lCtr).start

                    m_colEditFields.Add(cEditField)
                Next

            End If

            EditFields = m_colEditFields
        End Get
    End Property

    ''' <summary>
    ''' Two DLL steps run in sequence. First each edit's option is sent by its index, then
    ''' EE_UpdateRecord runs once with a 25-character buffer of 24 spaces plus a terminating null.
    ''' When NumEdits is 0, only the second step happens.
    ''' </summary>
    Public Sub Update()
        Dim lngRet As Long         ' higher accuracy return codes
        Dim lngLong As Long         ' used for temp storage (return value?)
        ' Never assigned, so EE_UpdateRecord receives the Long default of 0.
        Dim lngDummyHandle As Long   ' for REMOTE?  handle of this...
        Dim ix As Integer
        Dim szRecspace As String  ' needed for Chinese ID 64-bit values...

        ' This first update is required to push the "Exec Options" changes to
        '   the EDITCHKS file 
        ' The last part of the function ALSO updates this file, plus a bunch of other stuff
        For ix = 1 To NumEdits
            ' Collection items are 1-based but EditIndex is 0-based: item 1 gets 0 and item 2 gets
            ' 1, and this index is what EE_EditOptions receives.
            g_objEdSet.Edits.Item(ix).EditIndex = ix - 1

            ' *********************************************************
            ' *** Call DLL function ***
            ' *********************************************************
            ' ORDER OF ARGUEMENTS IS IMPORTANT!!!
            lngLong = EE_EditOptions(handle, CInt(g_objEdSet.Edits.Item(ix).EditIndex), g_objEdSet.Edits.Item(ix).EditOption)

            ' Copies the option just sent into EditOldOption, so the two values match after
            ' Update.
            g_objEdSet.Edits.Item(ix).EditOldOption = g_objEdSet.Edits.Item(ix).EditOption
        Next


        ' Set szRecSpace to all spaces before calling EE_UpdateRecord
        '   The DLL relies on the size of the incoming buffer
        ' needed more spaces to handle 64-bit values on the chinese ID
        szRecspace = Space$(24) & Chr(0)

        ' This checks the database for "differences" in some fields...
        '  and moves the data around...
        ' *********************************************************
        ' *** Call DLL function ***
        ' *********************************************************
        lngRet = EE_UpdateRecord(lngDummyHandle, szRecspace)

    End Sub

End Class
End Namespace
