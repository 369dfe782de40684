Imports DataControl

''' <summary>Table: EditMsg (t_EditMsg)
''' One recorded change of a field: in which table (DT) and object (ObID, ContentID), the ID and sub-ID
''' columns and values, the field and its alias, the old value, the kind of change (DML), who and where.
''' </summary>
Public Class t_EditMsg
    Inherits BaseTable

    ''' <summary>
    ''' These are the column names as written in EditMsg. EM_ID is the key column (mIDCol). Like
    ''' OP_Time, it has no typed f_ property, so both are reached only through these names.
    ''' </summary>
    Public Const c_EM_ID As String = "EM_ID"
    Public Const c_ObID As String = "ObID"
    Public Const c_ContentID As String = "ContentID"
    Public Const c_IDCol As String = "IDCol"
    Public Const c_IDVal As String = "IDVal"
    Public Const c_SubIDCol As String = "SubIDCol"
    Public Const c_SubIDVal As String = "SubIDVal"
    Public Const c_Field As String = "Field"
    Public Const c_FieldAlias As String = "FieldAlias"
    Public Const c_OLDValue As String = "OLDValue"
    Public Const c_DML As String = "DML"
    Public Const c_OPer As String = "OPer"
    Public Const c_OPIP As String = "OPIP"
    Public Const c_OPPC As String = "OPPC"
    Public Const c_DT As String = "DT"
    Public Const c_OP_Time As String = "OP_Time"

    ''' <summary>
    ''' There are sixteen columns, and the same string is returned by s_F and s_F_C. The order must
    ''' match en_EditMsg and mCols position for position, because GetColName maps one to the other
    ''' by index.
    ''' </summary>
    Public Const cl_Field As String = "EM_ID,ObID,ContentID,IDCol,IDVal,SubIDCol,SubIDVal,Field,FieldAlias,OLDValue,DML,OPer,OPIP,OPPC,DT,OP_Time"

    ''' <summary>
    ''' The values 0 to 15 are positions in mCols. For example, e_DML is 10 and resolves to "dml",
    ''' and e_OP_Time is 15 and resolves to "op_time".
    ''' </summary>
    Public Enum en_EditMsg
        e_EM_ID = 0
        e_ObID = 1
        e_ContentID = 2
        e_IDCol = 3
        e_IDVal = 4
        e_SubIDCol = 5
        e_SubIDVal = 6
        e_Field = 7
        e_FieldAlias = 8
        e_OLDValue = 9
        e_DML = 10
        e_OPer = 11
        e_OPIP = 12
        e_OPPC = 13
        e_DT = 14
        e_OP_Time = 15
    End Enum

    ''' <summary>
    ''' These connection settings are held per instance and stay Nothing until assigned through the
    ''' properties below.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "EditMsg"

    ''' <summary>
    ''' One value is shared by all instances and returned by IDCol, so the key of this table is
    ''' EM_ID.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_EM_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_EditMsg.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "em_id", "obid", "contentid", "idcol", "idval", "subidcol", "subidval", "field", "fieldalias", "oldvalue", "dml", "oper", "opip", "oppc", "dt", "op_time"
        })

    ''' <summary>
    ''' No column here is summed or shown with fixed decimals, so these eight properties return
    ''' empty strings.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field
        End Get
    End Property

    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal Value As String)
            mDefault_ConnectionString = Value
        End Set
    End Property
    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal Value As String)
            mDefault_DataBase = Value
        End Set
    End Property
    ''' <summary>
    ''' The base constructor runs before the field initialiser, so an empty name falls back to EditMsg.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing also equals an empty string in Visual Basic, so a field not yet initialised
            ' when the base constructor reads Table gets the fallback. The name is stored back
            ' afterwards.
            If mTable = "" Then
                mTable = "EditMsg"
            End If
            Return mTable
        End Get
    End Property
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    ''' <summary>
    ''' The shared list itself is returned. Adding or reordering entries through Cols would shift
    ''' GetColName for every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
    ''' <summary>
    ''' A value outside 0 to 15 makes the List indexer raise ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_EditMsg) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' ObID and OPer are typed Integer, while ContentID, IDVal and SubIDVal are Long. Each getter
    ''' converts the value from GetValue to the declared type.
    ''' </summary>
    Public Property f_ObID() As Integer
        Get
            Return GetValue(c_ObID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_ObID, Value)
            NewDirtyCol(c_ObID)
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value and then passes the same column constant to NewDirtyCol. A new
    ''' property should keep both calls with one constant, since that name is the only link to its
    ''' column.
    ''' </summary>
    Public Property f_ContentID() As Long
        Get
            Return GetValue(c_ContentID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_ContentID, Value)
            NewDirtyCol(c_ContentID)
        End Set
    End Property
    Public Property f_IDCol() As String
        Get
            Return GetValue(c_IDCol)
        End Get
        Set(ByVal Value As String)
            SetValue(c_IDCol, Value)
            NewDirtyCol(c_IDCol)
        End Set
    End Property
    ''' <summary>
    ''' IDVal is Long even though f_ObID is Integer, so wider key values can be recorded here.
    ''' </summary>
    Public Property f_IDVal() As Long
        Get
            Return GetValue(c_IDVal)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_IDVal, Value)
            NewDirtyCol(c_IDVal)
        End Set
    End Property
    Public Property f_SubIDCol() As String
        Get
            Return GetValue(c_SubIDCol)
        End Get
        Set(ByVal Value As String)
            SetValue(c_SubIDCol, Value)
            NewDirtyCol(c_SubIDCol)
        End Set
    End Property
    Public Property f_SubIDVal() As Long
        Get
            Return GetValue(c_SubIDVal)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SubIDVal, Value)
            NewDirtyCol(c_SubIDVal)
        End Set
    End Property
    ''' <summary>
    ''' Field holds a column name as text, while FieldAlias holds a second name for it. Both are
    ''' plain strings that are stored as given.
    ''' </summary>
    Public Property f_Field() As String
        Get
            Return GetValue(c_Field)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Field, Value)
            NewDirtyCol(c_Field)
        End Set
    End Property
    Public Property f_FieldAlias() As String
        Get
            Return GetValue(c_FieldAlias)
        End Get
        Set(ByVal Value As String)
            SetValue(c_FieldAlias, Value)
            NewDirtyCol(c_FieldAlias)
        End Set
    End Property
    ''' <summary>
    ''' OLDValue is a String whatever the type of the field it records, so a number or date assigned
    ''' to it is converted to text on the way in.
    ''' </summary>
    Public Property f_OLDValue() As String
        Get
            Return GetValue(c_OLDValue)
        End Get
        Set(ByVal Value As String)
            SetValue(c_OLDValue, Value)
            NewDirtyCol(c_OLDValue)
        End Set
    End Property
    ''' <summary>
    ''' DML is free text. Nothing in this class limits which values it may hold.
    ''' </summary>
    Public Property f_DML() As String
        Get
            Return GetValue(c_DML)
        End Get
        Set(ByVal Value As String)
            SetValue(c_DML, Value)
            NewDirtyCol(c_DML)
        End Set
    End Property
    ''' <summary>
    ''' OPer is an Integer, while the two properties after it, OPIP and OPPC, are strings.
    ''' </summary>
    Public Property f_OPer() As Integer
        Get
            Return GetValue(c_OPer)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_OPer, Value)
            NewDirtyCol(c_OPer)
        End Set
    End Property
    Public Property f_OPIP() As String
        Get
            Return GetValue(c_OPIP)
        End Get
        Set(ByVal Value As String)
            SetValue(c_OPIP, Value)
            NewDirtyCol(c_OPIP)
        End Set
    End Property
    Public Property f_OPPC() As String
        Get
            Return GetValue(c_OPPC)
        End Get
        Set(ByVal Value As String)
            SetValue(c_OPPC, Value)
            NewDirtyCol(c_OPPC)
        End Set
    End Property
    ''' <summary>
    ''' This property maps the EditMsg column named DT; the table itself is EditMsg, as returned by
    ''' Table.
    ''' </summary>
    Public Property f_DT() As String
        Get
            Return GetValue(c_DT)
        End Get
        Set(ByVal Value As String)
            SetValue(c_DT, Value)
            NewDirtyCol(c_DT)
        End Set
    End Property

#Region "9.构造函数"
    ''' <summary>
    ''' Only a parameterless constructor and a DataRow constructor exist, so there is no overload
    ''' that loads a record by ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region
End Class
