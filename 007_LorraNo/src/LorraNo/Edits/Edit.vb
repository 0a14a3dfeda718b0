' Holds plain serializable records for edits, their reported errors, exceptions and the fields
' they cover, and each class does nothing beyond storing values through property accessors.
' Nothing here links the classes together. Any relation between an Edit, its EditError entries and
' its EditField items is kept by callers, for instance by matching EditName or EditIndex. Every
' class is marked Serializable, so the private fields, not the properties, make up the serialized
' form.
Namespace LorraNo.Edits
    ''' <summary>
    ''' The attribute serializes private fields by name, so renaming or retyping any m_ field in
    ''' these classes changes the stored layout and can stop earlier serialized instances from
    ''' loading.
    ''' </summary>
    <Serializable()>
    Public Class Edit
        ''' <summary>
        ''' Every field starts at its type's default, so a new Edit has Nothing for its name and
        ''' zero for each number until a caller assigns them.
        ''' </summary>
        Private m_strEditName As String
        Private m_lNumFields As Integer
        Private m_lEditOption As Integer
        Private m_lEditOldOption As Integer
        Private m_lEditIndex As Integer
        Private m_lStatus As Integer
        ''' <summary>
        ''' Errors, Warnings and Skips are plain counters with no range check. The class neither
        ''' increments them nor ties them to NumFields, so callers set each total directly.
        ''' </summary>
        Private m_lErrors As Integer
        Private m_lWarnings As Integer
        Private m_lSkips As Integer

        Public Property EditName As String
            Get
                Return m_strEditName
            End Get
            Set(value As String)
                m_strEditName = value
            End Set
        End Property

        Public Property NumFields As Integer
            Get
                Return m_lNumFields
            End Get
            Set(value As Integer)
                m_lNumFields = value
            End Set
        End Property

        Public Property EditOption As Integer
            Get
                Return m_lEditOption
            End Get
            Set(value As Integer)
                m_lEditOption = value
            End Set
        End Property

        ''' <summary>
        ''' EditOldOption is stored beside EditOption, and nothing copies one into the other. If it
        ''' is meant to keep the previous option, a caller must assign it before overwriting
        ''' EditOption.
        ''' </summary>
        Public Property EditOldOption As Integer
            Get
                Return m_lEditOldOption
            End Get
            Set(value As Integer)
                m_lEditOldOption = value
            End Set
        End Property

        Public Property EditIndex As Integer
            Get
                Return m_lEditIndex
            End Get
            Set(value As Integer)
                m_lEditIndex = value
            End Set
        End Property

        Public Property status() As Integer
            Get
                Return m_lStatus
            End Get
            Set(value As Integer)
                m_lStatus = value
            End Set
        End Property

        Public Property Errors() As Integer
            Get
                Return m_lErrors
            End Get
            Set(value As Integer)
                m_lErrors = value
            End Set
        End Property

        Public Property Warnings() As Integer
            Get
                Return m_lWarnings
            End Get
            Set(value As Integer)
                m_lWarnings = value
            End Set
        End Property

        Public Property Skips() As Integer
            Get
                Return m_lSkips
            End Get
            Set(value As Integer)
                m_lSkips = value
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class EditError
        Private m_strEditName As String
        Private m_lEditIndex As Integer
        Private m_lEditSetHnd As Integer
        Private m_strMsgType As String
        ''' <summary>
        ''' FieldCount is stored separately from the Fields collection and is never derived from it.
        ''' A caller that adds or removes items must update the count as well.
        ''' </summary>
        Private m_lFldCnt As Integer
        ''' <summary>
        ''' Stays Nothing until Fields is assigned. Microsoft.VisualBasic.Collection indexes its
        ''' items from 1, not 0.
        ''' </summary>
        Private m_colErrFlds As Microsoft.VisualBasic.Collection
        Private m_strErrMsg As String

        Public Property EditName As String
            Get
                Return m_strEditName
            End Get
            Set(value As String)
                m_strEditName = value
            End Set
        End Property

        Public Property EditIndex As Integer
            Get
                Return m_lEditIndex
            End Get
            Set(value As Integer)
                m_lEditIndex = value
            End Set
        End Property

        Public Property EditSetHnd As Integer
            Get
                Return m_lEditSetHnd
            End Get
            Set(value As Integer)
                m_lEditSetHnd = value
            End Set
        End Property

        Public Property MsgType As String
            Get
                Return m_strMsgType
            End Get
            Set(value As String)
                m_strMsgType = value
            End Set
        End Property

        Public Property ErrMsg As String
            Get
                Return m_strErrMsg
            End Get
            Set(value As String)
                m_strErrMsg = value
            End Set
        End Property

        Public Property Fields As Microsoft.VisualBasic.Collection
            Get
                ' Returns the stored collection itself rather than a copy, so items added or
                ' removed through the returned reference change this EditError too.
                Return m_colErrFlds
            End Get
            Set(value As Microsoft.VisualBasic.Collection)
                m_colErrFlds = value
            End Set
        End Property

        Public Property FieldCount As Integer
            Get
                Return m_lFldCnt
            End Get
            Set(value As Integer)
                m_lFldCnt = value
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class EditException
        Private m_strEditName As String
        ''' <summary>
        ''' Kept as Integer although the property exposes Short, so the setter widens any Short into
        ''' it without loss.
        ''' </summary>
        Private m_lEditOption As Integer

        Public Property EditName As String
            Get
                Return m_strEditName
            End Get
            Set(value As String)
                m_strEditName = value
            End Set
        End Property

        Public Property EditOption As Short
            Get
                ' CShort narrows the value back. A value set through the property always fits, for
                ' example -5 is stored as -5 and returned as -5. A field holding more than 32767
                ' would make CShort throw OverflowException.
                Return CShort(m_lEditOption)
            End Get
            Set(value As Short)
                m_lEditOption = value
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class EditField
        Private m_lfldnum As Integer
        ''' <summary>
        ''' start and length are Short, which limits each to -32768 through 32767. No check keeps
        ''' them positive or keeps start plus length inside any record.
        ''' </summary>
        Private m_istart As Short
        Private m_ilength As Short
        Private m_ihandle As Short
        Private m_strDescription As String

        Public Property fldnum As Integer
            Get
                Return m_lfldnum
            End Get
            Set(value As Integer)
                m_lfldnum = value
            End Set
        End Property

        Public Property start As Short
            Get
                Return m_istart
            End Get
            Set(value As Short)
                m_istart = value
            End Set
        End Property

        Public Property length As Short
            Get
                Return m_ilength
            End Get
            Set(value As Short)
                m_ilength = value
            End Set
        End Property

        Public Property handle As Short
            Get
                Return m_ihandle
            End Get
            Set(value As Short)
                m_ihandle = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return m_strDescription
            End Get
            Set(value As String)
                m_strDescription = value
            End Set
        End Property
    End Class
End Namespace
