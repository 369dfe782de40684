Imports DataControl

''' <summary>
''' Table: Account_Sheet_Combine_SID (t_Account_Sheet_Combine_SID). One sheet of a combined sheet: the
''' combined sheet (ASC_ID), the sheet's place in it (Seq, from 1) and its SID.
''' </summary>
Public Class t_Account_Sheet_Combine_SID
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Account_Sheet_Combine_SID
        ''' <summary>
        ''' The values run from 0 in declaration order, so e_ASCS_ID is 0 and e_Remark is 4. For
        ''' example, GetColName(e_Seq) reads index 2 of mCols and returns "seq".
        ''' </summary>
        e_ASCS_ID
        e_ASC_ID
        e_Seq
        e_SID
        e_Remark
    End Enum
    ''' <summary>
    ''' These are the mixed-case names that the field properties pass to GetValue, SetValue and
    ''' NewDirtyCol. GetColName returns the lower-case spellings held in mCols instead.
    ''' </summary>
    Public Const c_ASCS_ID As String = "ASCS_ID"
    Public Const c_ASC_ID As String = "ASC_ID"
    Public Const c_Seq As String = "Seq"
    Public Const c_SID As String = "SID"
    Public Const c_Remark As String = "Remark"

    ''' <summary>
    ''' This is the same text that s_F and s_F_C return. Adding or renaming a column means changing
    ''' these strings, s_F, mCols, the enum and the constants together.
    ''' </summary>
    Public Const cl_Field As String = "ASCS_ID,ASC_ID,Seq,SID,Remark"
    Public Const cl_Field_C As String = "ASCS_ID,ASC_ID,Seq,SID,Remark"

    ''' <summary>
    ''' These are per-instance settings, reachable only through the overridden
    ''' Default_ConnectionString and Default_DataBase properties. They are Nothing until something
    ''' sets them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Account_Sheet_Combine_SID"

    ''' <summary>
    ''' IDCol reports ASCS_ID as the key column for every instance, because this field is shared and
    ''' read-only.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_ASCS_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ascs_id", "asc_id", "seq", "sid", "remark"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' s_FDot2 through s_FSum_C all return empty strings, so this table names no columns in those
    ''' lists. Only s_F and s_F_C list the five columns.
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
            Return "ASCS_ID,ASC_ID,Seq,SID,Remark"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "ASCS_ID,ASC_ID,Seq,SID,Remark"
        End Get
    End Property
#End Region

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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Account_Sheet_Combine_SID.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The check runs on every read, and it only writes mTable when the name is still
            ' empty.
            If mTable = "" Then
                mTable = "Account_Sheet_Combine_SID"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As en_Account_Sheet_Combine_SID) As String
        ' The enum value is used directly as the list index. A value outside 0 to 4 makes the List
        ' indexer throw ArgumentOutOfRangeException.
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each setter stores the value first and then records the column with NewDirtyCol. Each
    ''' getter's result is converted to the property's type, which is Long here, Integer for Seq and
    ''' String for Remark.
    ''' </summary>
    Public Property f_ASCS_ID() As Long
        Get
            Return GetValue(c_ASCS_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_ASCS_ID, Value)
            NewDirtyCol(c_ASCS_ID)
        End Set
    End Property
    Public Property f_ASC_ID() As Long
        Get
            Return GetValue(c_ASC_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_ASC_ID, Value)
            NewDirtyCol(c_ASC_ID)
        End Set
    End Property
    Public Property f_Seq() As Integer
        Get
            Return GetValue(c_Seq)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Seq, Value)
            NewDirtyCol(c_Seq)
        End Set
    End Property
    Public Property f_SID() As Long
        Get
            Return GetValue(c_SID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SID, Value)
            NewDirtyCol(c_SID)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' New(Dr) builds an instance from an existing row; ListMe uses it once for each row that its
    ''' query returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

    ''' <summary>
    ''' Sets every field but the ID: the combined sheet, the place of the sheet in it (1-based),
    ''' the sheet's SID and a remark.
    ''' </summary>
    Public Sub Fill_All(Optional p_ASC_ID As Int64 = 0,
           Optional p_Seq As Int32 = 0,
           Optional p_SID As Int64 = 0,
           Optional p_Remark As String = "")
        ' Every assignment goes through a property setter, so all four columns are recorded with
        ' NewDirtyCol, even when the defaults are used. For example, Fill_All(7, 2) sets ASC_ID 7,
        ' Seq 2, SID 0 and Remark "".
        f_ASC_ID = p_ASC_ID
        f_Seq = p_Seq
        f_SID = p_SID
        f_Remark = p_Remark
    End Sub

    ''' <summary>
    ''' SmartQuery selects all columns where WhereField matches WhereFieldValue. The list keeps the
    ''' row order of the returned table, and no matching rows gives an empty list rather than
    ''' Nothing.
    ''' </summary>
    Public Function ListMe(WhereField As String, WhereFieldValue As Object) As List(Of t_Account_Sheet_Combine_SID)
        Dim LI As New List(Of t_Account_Sheet_Combine_SID)
        Dim dt = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_Account_Sheet_Combine_SID(dt.Rows(i))
            LI.Add(n)
        Next
        Return LI
    End Function

End Class
