Imports DataControl

''' <summary>
''' Table: Account_Storage_Inv (t_Account_Storage_Inv). Stock by storage place (Item_Storage
''' IST_ID), lot and product version of a unit's book type (Ac_Type).
''' </summary>
Public Class t_Account_Storage_Inv
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Account_Storage_Inv
        ''' <summary>
        ''' The values run from 0, from e_IST_ID up to e_Qty at 6. For example, GetColName(e_Qty)
        ''' returns "qty" from index 6 of mCols.
        ''' </summary>
        e_IST_ID
        e_LotID
        e_Product_ID
        e_PS_ID
        e_Ac_Type
        e_Bu_ID
        e_Qty
    End Enum

    ''' <summary>
    ''' The properties pass these mixed-case names to GetValue, SetValue and NewDirtyCol, while
    ''' mCols holds the same names in lower case.
    ''' </summary>
    Public Const c_IST_ID As String = "IST_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Ac_Type As String = "Ac_Type"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Qty As String = "Qty"

    ''' <summary>
    ''' This matches the string returned by s_F and s_F_C, so a column change has to be repeated
    ''' there, in mCols, in the enum and in the constants.
    ''' </summary>
    Public Const cl_Field As String = "IST_ID,LotID,Product_ID,PS_ID,Ac_Type,Bu_ID,Qty"
    Public Const cl_Field_C As String = "IST_ID,LotID,Product_ID,PS_ID,Ac_Type,Bu_ID,Qty"

    ''' <summary>
    ''' These connection settings start as Nothing, and only the overridden properties below read or
    ''' write them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Account_Storage_Inv"

    ''' <summary>
    ''' IDCol returns an empty string for this table, so it reports no single key column, unlike the
    ''' ASCS_ID key of the combined-sheet table.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = ""
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ist_id", "lotid", "product_id", "ps_id", "ac_type", "bu_id", "qty"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' All eight Dot and Sum lists are empty strings; only s_F and s_F_C name columns.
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
            Return "IST_ID,LotID,Product_ID,PS_ID,Ac_Type,Bu_ID,Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "IST_ID,LotID,Product_ID,PS_ID,Ac_Type,Bu_ID,Qty"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Account_Storage_Inv.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' The fallback assigns mTable only while it is still empty, and every later read
            ' returns the stored name.
            If mTable = "" Then
                mTable = "Account_Storage_Inv"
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

    ''' <summary>
    ''' The enum value indexes Cols directly, and a value outside 0 to 6 makes the List indexer
    ''' throw.
    ''' </summary>
    Public Function GetColName(index As en_Account_Storage_Inv) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' The property types differ by column. LotID is Long, Qty is Decimal and the rest are Integer,
    ''' and each getter converts GetValue's result to that type.
    ''' </summary>
    Public Property f_IST_ID() As Integer
        Get
            Return GetValue(c_IST_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IST_ID, Value)
            NewDirtyCol(c_IST_ID)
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
    Public Property f_Product_ID() As Integer
        Get
            Return GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    Public Property f_Ac_Type() As Integer
        Get
            Return GetValue(c_Ac_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Type, Value)
            NewDirtyCol(c_Ac_Type)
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
    ''' The DataRow constructor loads an existing row. The parameterless one starts an empty record
    ''' whose fields are set through the properties.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

    ''' <summary>
    ''' Finished-goods stock (Ac_Type 成品帐) of the unit's storage places for one product version:
    ''' one row per place and lot whose status is one of Status, with the place (单元), lot number,
    ''' lot date (入库日期), status and quantity (库存); places are in IST_ID order.
    ''' </summary>
    Public Shared Function Get_Pro_Storage_Inv_By_PS_ID(ByVal B As Bu, ByVal PS_ID As Integer, ByVal Status() As LotStatus) As DataTable
        ' The status filter is written into the SQL as literal integers rather than parameters.
        ' The values come only from the LotStatus enum.
        Dim St As New List(Of String)
        If Status IsNot Nothing Then
            For Each S As LotStatus In Status
                ' Each status becomes the text of its numeric value. For example, statuses with
                ' values 1 and 3 become "1" and "3" and are joined as "1,3".
                St.Add(CStr(CInt(S)))
            Next
        End If
        ' Passing Nothing or an empty array would produce "In ()", which is invalid SQL. Using -1
        ' keeps the query valid, and it then matches only lots whose LotStatus_ID is -1.
        If St.Count = 0 Then St.Add("-1")
        ' B.ID, PS_ID and the finished-goods book type bind to @p0, @p1 and @p2 in argument order,
        ' so the caller cannot choose Ac_Type. The inner join drops stock rows whose lot is
        ' missing. The left joins keep rows whose status or place is missing, leaving 状态 or 单元
        ' null. Grouping sums Qty per place and lot, and Having drops totals that net to zero: for
        ' example, rows of 5 and -5 for place 3, lot 10 are omitted.
        Return PTable("Select ASI.IST_ID As Ist_ID, Item_Storage.Ist_Name As 单元, ASI.LotID, Lot.LotNo As 批次号, Lot.LotDate As 入库日期, " &
                      "Lot.LotStatus_ID, LotStatus.LotStatus As 状态, Sum(ASI.Qty) As 库存 " &
                      "From Account_Storage_Inv As ASI " &
                      "Inner Join Lot On Lot.LotID=ASI.LotID " &
                      "Left Join LotStatus On LotStatus.LotStatus_ID=Lot.LotStatus_ID " &
                      "Left Join Item_Storage On Item_Storage.Ist_ID=ASI.IST_ID " &
                      "Where ASI.Bu_ID=@p0 And ASI.PS_ID=@p1 And ASI.Ac_Type=@p2 " &
                      "And Lot.LotStatus_ID In (" & String.Join(",", St) & ") " &
                      "Group By ASI.IST_ID, Item_Storage.Ist_Name, ASI.LotID, Lot.LotNo, Lot.LotDate, Lot.LotStatus_ID, LotStatus.LotStatus " &
                      "Having Sum(ASI.Qty)<>0 Order By ASI.IST_ID, ASI.LotID",
                      B.ID, PS_ID, CInt(Ac_Book_Type.成品帐))
    End Function
End Class
