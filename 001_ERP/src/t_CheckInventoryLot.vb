Imports DataControl

''' <summary>
''' Table: CheckInventoryLot (t_CheckInventoryLot). A lot made for a counted line that had none, so
''' that its goods can be labelled: the lot (in the unit's Lot_&lt;Bu_ID&gt; table) with the count, line,
''' place, status and quantity it was made for.
''' </summary>
Public Class t_CheckInventoryLot
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_CheckInventoryLot
        ''' <summary>
        ''' Members are numbered from 0, so e_CIL_ID is 0 and e_Qty is 11, one for each of the 12
        ''' entries of mCols. For example, GetColName(e_LotNo) returns Cols(10), which is "lotno".
        ''' Changing a column means changing the enum, the c_ constants, cl_Field, cl_Field_C,
        ''' mCols, s_F and s_F_C together.
        ''' </summary>
        e_CIL_ID
        e_CI_ID
        e_CII_ID
        e_LotID
        e_Bu_ID
        e_Ac_Type
        e_IV_ID
        e_Ist_ID
        e_LotStatus_ID
        e_LotDate
        e_LotNo
        e_Qty
    End Enum

    ''' <summary>
    ''' These are the mixed-case names the f_ properties use. Lower-cased, each one equals the mCols
    ''' entry at its enum index.
    ''' </summary>
    Public Const c_CIL_ID As String = "CIL_ID"
    Public Const c_CI_ID As String = "CI_ID"
    Public Const c_CII_ID As String = "CII_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Ac_Type As String = "Ac_Type"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Ist_ID As String = "Ist_ID"
    Public Const c_LotStatus_ID As String = "LotStatus_ID"
    Public Const c_LotDate As String = "LotDate"
    Public Const c_LotNo As String = "LotNo"
    Public Const c_Qty As String = "Qty"

    Public Const cl_Field As String = "CIL_ID,CI_ID,CII_ID,LotID,Bu_ID,Ac_Type,IV_ID,Ist_ID,LotStatus_ID,LotDate,LotNo,Qty"
    Public Const cl_Field_C As String = "CIL_ID,CI_ID,CII_ID,LotID,Bu_ID,Ac_Type,IV_ID,Ist_ID,LotStatus_ID,LotDate,LotNo,Qty"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "CheckInventoryLot"

    Private Shared ReadOnly mIDCol As String = c_CIL_ID
    ''' <summary>
    ''' Every instance shares this list, and Cols returns this same object, so callers must only
    ''' read it.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cil_id", "ci_id", "cii_id", "lotid", "bu_id", "ac_type", "iv_id", "ist_id", "lotstatus_id", "lotdate", "lotno", "qty"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' Every group list for this table is empty. Unlike in CheckInventoryItem, Qty here is named in
    ''' neither s_FDot4 nor s_FSum.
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
            Return "CIL_ID,CI_ID,CII_ID,LotID,Bu_ID,Ac_Type,IV_ID,Ist_ID,LotStatus_ID,LotDate,LotNo,Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "CIL_ID,CI_ID,CII_ID,LotID,Bu_ID,Ac_Type,IV_ID,Ist_ID,LotStatus_ID,LotDate,LotNo,Qty"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to CheckInventoryLot.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The fallback name is written back to mTable, so later reads skip this check.
            If mTable = "" Then
                mTable = "CheckInventoryLot"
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

    Public Function GetColName(index As en_CheckInventoryLot) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' CIL_ID, CI_ID, CII_ID and LotID are Long, matching the Long CII_ID, CI_ID and LotID of
    ''' t_CheckInventoryItem. Bu_ID, Ac_Type, IV_ID, Ist_ID and LotStatus_ID are Integer.
    ''' </summary>
    Public Property f_CIL_ID() As Long
        Get
            Return GetValue(c_CIL_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CIL_ID, Value)
            NewDirtyCol(c_CIL_ID)
        End Set
    End Property
    Public Property f_CI_ID() As Long
        Get
            Return GetValue(c_CI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CI_ID, Value)
            NewDirtyCol(c_CI_ID)
        End Set
    End Property
    Public Property f_CII_ID() As Long
        Get
            Return GetValue(c_CII_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CII_ID, Value)
            NewDirtyCol(c_CII_ID)
        End Set
    End Property
    Public Property f_LotID() As Long
        Get
            Return GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    ''' <summary>
    ''' Holds an Ac_Book_Type as its Integer value, which GenerateInventoryLot converts through
    ''' CInt.
    ''' </summary>
    Public Property f_Ac_Type() As Integer
        Get
            Return GetValue(c_Ac_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Type, Value)
            NewDirtyCol(c_Ac_Type)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_Ist_ID() As Integer
        Get
            Return GetValue(c_Ist_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ist_ID, Value)
            NewDirtyCol(c_Ist_ID)
        End Set
    End Property
    ''' <summary>
    ''' Holds a LotStatus as its Integer value. GenerateInventoryLot writes the same value into the
    ''' new lot.
    ''' </summary>
    Public Property f_LotStatus_ID() As Integer
        Get
            Return GetValue(c_LotStatus_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_LotStatus_ID, Value)
            NewDirtyCol(c_LotStatus_ID)
        End Set
    End Property
    Public Property f_LotDate() As Date
        Get
            Return GetValue(c_LotDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_LotDate, Value)
            NewDirtyCol(c_LotDate)
        End Set
    End Property
    Public Property f_LotNo() As String
        Get
            Return GetValue(c_LotNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_LotNo, Value)
            NewDirtyCol(c_LotNo)
        End Set
    End Property
    ''' <summary>
    ''' This is the quantity the lot was made with; GenerateInventoryLot gives the same value to the
    ''' lot's f_LotQty.
    ''' </summary>
    Public Property f_Qty() As Decimal
        Get
            Return GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' Each constructor forwards its arguments unchanged to the matching BaseTable constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub
    ''' <summary>
    ''' A new record whose SQL runs through mop; no row is loaded.
    ''' </summary>
    Public Sub New(ByVal mop As Op)
        MyBase.New()
        ' Op is assigned only after the parameterless base constructor has run, so that
        ' constructor runs before mop is set.
        MyBase.Op = mop
    End Sub
#End Region

    ''' <summary>
    ''' Gives a counted line the lot it is labelled with: a new lot of the unit (its Lot_&lt;Bu_ID&gt;
    ''' table) for the item version, with the given number, date and status and the counted
    ''' quantity; the lot is recorded here against the count and its line, and the line
    ''' (CheckInventoryItem.LotID) takes it. All in one transaction; returns the record.
    ''' </summary>
    Public Shared Function GenerateInventoryLot(ByVal Bu_ID As Integer, ByVal Ac As Ac_Book_Type, ByVal IV_ID As Integer, ByVal Ist_ID As Integer,
                                                ByVal Status As LotStatus, ByVal LotDate As DateTime, ByVal LotNo As String,
                                                ByVal CII_ID As Long, ByVal CI_ID As Long, ByVal Qty As Decimal) As t_CheckInventoryLot
        ' The unit record supplies Lot_Table, the name of the table the new lot goes into. GetBu
        ' is called before the Try, so if it throws, the exception propagates without AfterFail
        ' being called.
        Dim B As Bu = ERP_RALDATEC.RALDATECGroup.GetBu(Bu_ID)
        ' One Op, in insert mode, carries all three writes below and is committed once at the end.
        ' It is created before the Try so that the Catch can pass it to AfterFail.
        Dim mop As New Op(0, "CheckInventoryLot", "盘点批次", OP_Mode.Insert)
        Try
            ' No argument is checked here: an empty LotNo or a zero or negative Qty is written as
            ' given. Ist_ID and Ac are not set on the lot; they are kept only in the
            ' CheckInventoryLot record.
            Dim L As New t_Lot(B.Lot_Table)
            L.f_LotNo = LotNo
            L.f_LotDate = LotDate
            L.f_LotStatus_ID = CInt(Status)
            L.f_IV_ID = IV_ID
            L.f_LotQty = Qty
            L.f_LotBu_ID = Bu_ID
            ' Source_ID links the lot back to the counted line by CII_ID.
            L.f_Source_ID = CII_ID
            ' The description is a fixed text, a space and the count ID. For example, with CI_ID
            ' 57 it ends in " 57".
            L.f_LotDescription = "盘点 " & CI_ID
            ' The lot must be inserted first, because the record and the line update both read
            ' L.IDValue after this call.
            L.Insert(mop, B.Lot_Table)

            ' The record is built on the same mop, so its Insert goes through the same Op as the
            ' lot.
            Dim CIL As New t_CheckInventoryLot(mop)
            CIL.f_CI_ID = CI_ID
            CIL.f_CII_ID = CII_ID
            CIL.f_LotID = L.IDValue
            CIL.f_Bu_ID = Bu_ID
            ' Enum arguments are stored as their Integer values. Status is written both here and
            ' on the lot.
            CIL.f_Ac_Type = CInt(Ac)
            CIL.f_IV_ID = IV_ID
            CIL.f_Ist_ID = Ist_ID
            CIL.f_LotStatus_ID = CInt(Status)
            CIL.f_LotDate = LotDate
            CIL.f_LotNo = LotNo
            CIL.f_Qty = Qty
            CIL.Insert(mop)

            ' Sets LotID on the line whose CII_ID equals the argument. The line is not loaded, so
            ' a t_CheckInventoryItem already in memory for it keeps its old f_LotID. Calling this
            ' method twice for one line makes two lots and two records, and the line ends up
            ' holding the second lot's ID.
            mop.Update("CheckInventoryItem", "LotID", L.IDValue, "CII_ID", CII_ID)
            ' Commit comes only after all three writes, and the record is returned only if Commit
            ' does not throw.
            mop.Commit()
            Return CIL
        Catch ex As Exception
            ' Any exception from the writes or the commit goes to AfterFail with the same Op. It
            ' is then rethrown with a bare Throw, which keeps its original stack trace, and no
            ' record is returned.
            DataControl.Op.AfterFail(mop)
            Throw
        End Try
    End Function
End Class
