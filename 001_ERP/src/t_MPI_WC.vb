''' <summary>Table: MPI_WC (t_MPI_WC)
''' A production plan line of a work centre: on MPI_Date, in shift PShift_ID, WC_ID makes
''' MPI_Quantity of product version PS_ID (whose own item version is IV_ID). Parts are issued to it
''' from the warehouse (MPIWC_ISS_Sheet / MPIWC_ISS) against its bill of materials (Abomv/Abom of IV_ID).
''' </summary>
Public Partial Class t_MPI_WC
    Inherits BaseTable

    Public Const c_MPIWC_ID As String = "MPIWC_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_WC_ID As String = "WC_ID"
    Public Const c_PShift_ID As String = "PShift_ID"
    Public Const c_Shift_No As String = "Shift_No"
    Public Const c_MPI_Date As String = "MPI_Date"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_MPI_Quantity As String = "MPI_Quantity"
    Public Const c_MPI_Remark As String = "MPI_Remark"
    Public Const c_Deleted As String = "Deleted"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "MPIWC_ID,Bu_ID,WC_ID,PShift_ID,Shift_No,MPI_Date,Product_ID,PS_ID,Item_ID,IV_ID,MPI_Quantity,MPI_Remark,Deleted"
    Public Const cl_Field_C As String = "MPIWC_ID,Bu_ID,WC_ID,PShift_ID,Shift_No,MPI_Date,Product_ID,PS_ID,Item_ID,IV_ID,MPI_Quantity,MPI_Remark,Deleted"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "MPI_WC"

    Private Shared ReadOnly mIDCol As String = c_MPIWC_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_MPI_WC; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"mpiwc_id", "bu_id", "wc_id", "pshift_id", "shift_no", "mpi_date", "product_id", "ps_id", "item_id", "iv_id", "mpi_quantity", "mpi_remark", "deleted"})

#Region "固定代码"
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to MPI_WC.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "MPI_WC"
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

    Public Function GetColName(index As en_MPI_WC)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_MPIWC_ID() As Long
        Get
            Return MyBase.GetValue(c_MPIWC_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_MPIWC_ID, Value)
            NewDirtyCol(c_MPIWC_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_WC_ID() As Integer
        Get
            Return MyBase.GetValue(c_WC_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_WC_ID, Value)
            NewDirtyCol(c_WC_ID)
        End Set
    End Property
    Public Property f_PShift_ID() As Integer
        Get
            Return MyBase.GetValue(c_PShift_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_PShift_ID, Value)
            NewDirtyCol(c_PShift_ID)
        End Set
    End Property
    Public Property f_Shift_No() As String
        Get
            Return MyBase.GetValue(c_Shift_No)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Shift_No, Value)
            NewDirtyCol(c_Shift_No)
        End Set
    End Property
    Public Property f_MPI_Date() As Date
        Get
            Return MyBase.GetValue(c_MPI_Date)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_MPI_Date, Value)
            NewDirtyCol(c_MPI_Date)
        End Set
    End Property
    Public Property f_Product_ID() As Integer
        Get
            Return MyBase.GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return MyBase.GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    Public Property f_Item_ID() As Integer
        Get
            Return MyBase.GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return MyBase.GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_MPI_Quantity() As Decimal
        Get
            Return MyBase.GetValue(c_MPI_Quantity)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_MPI_Quantity, Value)
            NewDirtyCol(c_MPI_Quantity)
        End Set
    End Property
    Public Property f_MPI_Remark() As String
        Get
            Return MyBase.GetValue(c_MPI_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_MPI_Remark, Value)
            NewDirtyCol(c_MPI_Remark)
        End Set
    End Property
    Public Property f_Deleted() As Boolean
        Get
            Return MyBase.GetValue(c_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Deleted, Value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "关联对象"
    Private _objWC_ID As t_P_WC
    ''' <summary>
    ''' 对象:t_P_WC;外键:f_WC_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objWC_ID As t_P_WC
        Get
            If _objWC_ID Is Nothing AndAlso f_WC_ID > 0 Then
                _objWC_ID = New t_P_WC(MyBase.Op, f_WC_ID)
            End If
            Return _objWC_ID
        End Get
        Set(value As t_P_WC)
            _objWC_ID = value
        End Set
    End Property
    Private _objPShift_ID As t_PShift
    ''' <summary>
    ''' 对象:t_PShift;外键:f_PShift_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objPShift_ID As t_PShift
        Get
            If _objPShift_ID Is Nothing AndAlso f_PShift_ID > 0 Then
                _objPShift_ID = New t_PShift(MyBase.Op, f_PShift_ID)
            End If
            Return _objPShift_ID
        End Get
        Set(value As t_PShift)
            _objPShift_ID = value
        End Set
    End Property
    Private _objItem_ID As t_Item
    ''' <summary>
    ''' 对象:t_Item;外键:f_Item_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objItem_ID As t_Item
        Get
            If _objItem_ID Is Nothing AndAlso f_Item_ID > 0 Then
                _objItem_ID = New t_Item(MyBase.Op, f_Item_ID)
            End If
            Return _objItem_ID
        End Get
        Set(value As t_Item)
            _objItem_ID = value
        End Set
    End Property
    Private _objProduct_ID As t_Product
    ''' <summary>
    ''' 对象:t_Product;外键:f_Product_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objProduct_ID As t_Product
        Get
            If _objProduct_ID Is Nothing AndAlso f_Product_ID > 0 Then
                _objProduct_ID = New t_Product(MyBase.Op, f_Product_ID)
            End If
            Return _objProduct_ID
        End Get
        Set(value As t_Product)
            _objProduct_ID = value
        End Set
    End Property
#End Region

#Region "BOM"
    ''' <summary>The plan as a touch tile names it: work centre, shift and the item's drawing number.</summary>
    Public Function Get_Plan_Show_Name() As String
        Dim W As String = If(objWC_ID Is Nothing, "", DC.NotNull(objWC_ID.f_WC_Name))
        Dim S As String = If(objPShift_ID Is Nothing, "", DC.NotNull(objPShift_ID.f_Shift_Name))
        Dim I As String = If(objItem_ID Is Nothing, "", DC.NotNull(objItem_ID.f_Item_DrawNo))
        Return W & "." & S & "." & I
    End Function

    ''' <summary>The product's name, as shown on the plan: Chinese name and part number.</summary>
    Public Function Product_Name() As String
        If objProduct_ID Is Nothing Then Return ""
        Return (DC.NotNull(objProduct_ID.f_Product_Chinese_Name) & " " & DC.NotNull(objProduct_ID.f_Product_PartNo)).Trim
    End Function

    ''' <summary>
    ''' The parts of the plan's bill of materials (the active Abomv of IV_ID): quantity per
    ''' product and the quantity the plan needs.
    ''' </summary>
    Public Function Get_BOM_Iss_Items() As DataTable
        Return ERP_Sql.PTable("Select Abom.Item_ID, Item.Item_Name As 名称, Item.Item_DrawNo As 图号, Item_Version.Item_Version As 版本, " &
            "Abom.Qty As 单机用量, Abom.Qty * @p0 As 需求数 " &
            "From Abomv Inner Join Abom On Abom.Abv_ID=Abomv.Abv_ID " &
            "Inner Join Item On Item.Item_ID=Abom.Item_ID Left Join Item_Version On Item_Version.IV_ID=Abom.IV_ID " &
            "Where Abomv.Active=1 And Abomv.IV_ID=@p1 Order By Item.Item_DrawNo", f_MPI_Quantity, f_IV_ID)
    End Function

    ''' <summary>
    ''' The bill of materials with what was issued: one row per issue (MPIWC_ISS) of each part,
    ''' or one row with empty issue columns for a part not issued yet. 需求数 is the plan's need,
    ''' 库存 the unit's stock of the part in its storage places, 已投数 all issued so far.
    ''' </summary>
    Public Function Get_BOM_Iss() As DataTable
        Dim Def As New t_Account_Storage_Part2_Definition(CLng(f_Bu_ID))
        Dim Inv As String = "Convert(decimal(19,4),0)"
        If DC.NotNull(Def.f_Table_Storage_Inv) <> "" Then
            Inv = "IsNull((Select Sum(V.Qty) From [" & Def.f_Table_Storage_Inv & "] As V Where V.Item_ID=Abom.Item_ID),0)"
        End If
        Return ERP_Sql.PTable("Select Abom.AB_ID, Abom.IV_ID, I.MI_ID, Abom.Item_ID, Item.Item_Name As 名称, Item.Item_DrawNo As 图号, " &
            "Item_Version.Item_Version As 版本, Abom.Qty As 单机用量, Abom.Qty * @p0 As 需求数, " & Inv & " As 库存, " &
            "IsNull((Select Sum(S.Qty) From MPIWC_ISS As S Where S.MPIWC_ID=@p1 And S.Item_ID=Abom.Item_ID),0) As 已投数, " &
            "I.Box_Name As 件数, I.ISS_Moment As 投料时刻, I.Issuer_name As 投料员, I.Qty As 数量 " &
            "From Abomv Inner Join Abom On Abom.Abv_ID=Abomv.Abv_ID " &
            "Inner Join Item On Item.Item_ID=Abom.Item_ID Left Join Item_Version On Item_Version.IV_ID=Abom.IV_ID " &
            "Left Join MPIWC_ISS As I On I.MPIWC_ID=@p1 And I.Item_ID=Abom.Item_ID " &
            "Where Abomv.Active=1 And Abomv.IV_ID=@p2 Order By Item.Item_DrawNo, I.ISS_Moment", f_MPI_Quantity, IDValue, f_IV_ID)
    End Function

    ''' <summary>Whether the item is a part of the plan's bill of materials.</summary>
    Public Function Check_Bom_Have_Item(Item As t_Item) As Boolean
        Return ERP_Sql.PRow("Select Top 1 Abom.Item_ID From Abomv Inner Join Abom On Abom.Abv_ID=Abomv.Abv_ID " &
                            "Where Abomv.Active=1 And Abomv.IV_ID=@p0 And Abom.Item_ID=@p1", f_IV_ID, Item.f_Item_ID) IsNot Nothing
    End Function
#End Region

#Region "Issue"
    ''' <summary>
    ''' Books an issue line (ISS, of sheet SH) the production line has signed for, from stock that
    ''' was not in a labelled box (see the overloads for boxes).
    ''' </summary>
    Public Shared Function op_Warehouse_Iss_To_MPI_Wc(MW As t_MPI_WC, SH As t_MPIWC_ISS_Sheet, ISS As t_MPIWC_ISS) As Op
        Return Issue(MW, SH, ISS, 0, 0, 0)
    End Function
    ''' <summary>The same, the parts taken from lot package Li.</summary>
    Public Shared Function op_Warehouse_Iss_To_MPI_Wc(MW As t_MPI_WC, SH As t_MPIWC_ISS_Sheet, ISS As t_MPIWC_ISS, Li As t_Supplier_Manu_Lot_Item) As Op
        Return Issue(MW, SH, ISS, Li.f_SMT_ID, Li.f_SMM_ID, Li.f_SMLI_ID)
    End Function
    ''' <summary>The same, the parts taken from middle box LM.</summary>
    Public Shared Function op_Warehouse_Iss_To_MPI_Wc(MW As t_MPI_WC, SH As t_MPIWC_ISS_Sheet, ISS As t_MPIWC_ISS, LM As t_Supplier_Manu_Middle_Box) As Op
        Return Issue(MW, SH, ISS, LM.f_SMT_ID, LM.f_SMM_ID, 0)
    End Function
    ''' <summary>The same, the parts taken from top box LT.</summary>
    Public Shared Function op_Warehouse_Iss_To_MPI_Wc(MW As t_MPI_WC, SH As t_MPIWC_ISS_Sheet, ISS As t_MPIWC_ISS, LT As t_Supplier_Manu_Top_Box) As Op
        Return Issue(MW, SH, ISS, LT.f_SMT_ID, 0, 0)
    End Function

    ''' <summary>
    ''' In one transaction: the issue sheet and line are stored as signed (made when they were
    ''' not saved before) and the line's quantity is booked out of the unit's stock to the line
    ''' (t_PartScanOut.Book_Out: title 54, with the plan, the issue line and the box). Returns the
    ''' committed Op (OP_Result: the ledger entry's Ac_ID), or Nothing when it failed (nothing is
    ''' stored).
    ''' </summary>
    Friend Shared Function Issue(MW As t_MPI_WC, SH As t_MPIWC_ISS_Sheet, ISS As t_MPIWC_ISS, SMT_ID As Long, SMM_ID As Long, SMLI_ID As Long) As Op
        If MW Is Nothing OrElse SH Is Nothing OrElse ISS Is Nothing OrElse ISS.f_Qty <= 0 Then Return Nothing
        Dim Book As DataRow = t_PartScanOut.Parts_Book(MW.f_Bu_ID)
        If Book Is Nothing Then Return Nothing
        Dim WC_Name As String = If(MW.objWC_ID Is Nothing, "", MW.objWC_ID.f_WC_Name)
        Dim Place As String = ""
        If ISS.f_Sub_Ist_ID > 0 Then
            Place = New t_Item_Storage_Sub(CLng(ISS.f_Sub_Ist_ID)).Get_Full_Name
        ElseIf ISS.f_Ist_ID > 0 Then
            Place = New t_Item_Storage(CLng(ISS.f_Ist_ID)).Get_Full_Name
        End If
        ' What a rolled-back call must give back: the sheet and line stay new when this call made them.
        Dim SH_New As Boolean = SH.IDValue <= 0, ISS_New As Boolean = ISS.IDValue <= 0, MIS_ID As Long = ISS.f_MIS_ID
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Warehouse_Iss_To_MPI_Wc", False, False, "")
            Dim Now_ As Date = DC.Get_Db_Now()
            If SH.f_Accepted_Moment = Date.MinValue Then SH.f_Accepted_Moment = Now_
            SH.f_Accepted = True
            If SH.IDValue > 0 Then SH.Update(mop) Else SH.Insert(mop)
            ISS.f_MIS_ID = SH.IDValue
            If ISS.f_Accepted_Moment = Date.MinValue Then ISS.f_Accepted_Moment = Now_
            ISS.f_Accepted = True
            If ISS.IDValue > 0 Then ISS.Update(mop) Else ISS.Insert(mop)
            Dim Ac_ID As Long = t_PartScanOut.Book_Out(mop, Book, MW.f_Bu_ID, t_PartScanOut.Title_To_Line, MW.f_WC_ID, WC_Name, ISS.f_Item_ID, ISS.f_IV_ID,
                                                       ISS.f_LotID, ISS.f_LotNo, ISS.f_Qty, ISS.f_Unit, ISS.f_Ist_ID, ISS.f_Sub_Ist_ID, SMT_ID, SMM_ID, SMLI_ID,
                                                       SH.f_Issuer, MW.IDValue, ISS.IDValue, Place)
            mop.OP_Result = Ac_ID
            mop.Commit()
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            ' The inserts were undone: the next call on the same sheet or line must insert them again.
            If SH_New Then SH.IDValue = 0
            If ISS_New Then ISS.IDValue = 0
            ISS.f_MIS_ID = MIS_ID
            Return Nothing
        End Try
    End Function
#End Region
#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_MPI_WC
        e_MPIWC_ID = 0
        e_Bu_ID
        e_WC_ID
        e_PShift_ID
        e_Shift_No
        e_MPI_Date
        e_Product_ID
        e_PS_ID
        e_Item_ID
        e_IV_ID
        e_MPI_Quantity
        e_MPI_Remark
        e_Deleted
    End Enum
#End Region
End Class
