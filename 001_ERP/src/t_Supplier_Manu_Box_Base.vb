''' <summary>
''' Base of the box tables of a supplier delivery (t_Supplier_Manu_Lot_Item, t_Supplier_Manu_Middle_Box,
''' t_Supplier_Manu_Top_Box). The three tables share one layout and column order, that of
''' DI_Box.en_Supplier_Manu_Lot_Item, which DI_Box forwards to whichever level it wraps; each table gives
''' its name (Table) and ID column (IDCol). SMLI_ID, SMM_ID and SMT_ID name the lot package, middle box
''' and top box (0 where a level is not there), DII_ID the incoming delivery.
''' </summary>
Public MustInherit Class t_Supplier_Manu_Box_Base
    Inherits BaseTable

    Public Const c_SMLI_ID As String = "SMLI_ID"
    Public Const c_SML_ID As String = "SML_ID"
    Public Const c_No As String = "No"
    Public Const c_IQty As String = "IQty"
    Public Const c_Code As String = "Code"
    Public Const c_Supplier_ID As String = "Supplier_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_ManuLot As String = "ManuLot"
    Public Const c_ManuDate As String = "ManuDate"
    Public Const c_IsFull As String = "IsFull"
    Public Const c_SMM_ID As String = "SMM_ID"
    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_DII_ID As String = "DII_ID"
    Public Const c_DII_Date As String = "DII_Date"
    Public Const c_Freezed As String = "Freezed"
    Public Const c_Box_Name As String = "Box_Name"
    Public Const c_PWC_ID As String = "PWC_ID"

    ''' <summary>
    ''' Lower-case column names in the order of DI_Box.en_Supplier_Manu_Lot_Item, which the field lists index.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"smli_id", "sml_id", "no", "iqty", "code", "supplier_id", "item_id", "iv_id", "manulot", "manudate", "isfull", "used", "useddate", "smm_id", "smt_id", "lotid", "dii_id", "dii_date", "freezed", "box_name", "pwc_id", "mpiwc_id", "code2", "isreworked"})

#Region "固定代码"
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As DI_Box.en_Supplier_Manu_Lot_Item) As String
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_SMLI_ID() As Long
        Get
            Return MyBase.GetValue(c_SMLI_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMLI_ID, Value)
            NewDirtyCol(c_SMLI_ID)
        End Set
    End Property
    Public Property f_SML_ID() As Long
        Get
            Return MyBase.GetValue(c_SML_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SML_ID, Value)
            NewDirtyCol(c_SML_ID)
        End Set
    End Property
    Public Property f_No() As Integer
        Get
            Return MyBase.GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_No, Value)
            NewDirtyCol(c_No)
        End Set
    End Property
    Public Property f_IQty() As Decimal
        Get
            Return MyBase.GetValue(c_IQty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_IQty, Value)
            NewDirtyCol(c_IQty)
        End Set
    End Property
    Public Property f_Code() As String
        Get
            Return MyBase.GetValue(c_Code)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Code, Value)
            NewDirtyCol(c_Code)
        End Set
    End Property
    Public Property f_Supplier_ID() As Integer
        Get
            Return MyBase.GetValue(c_Supplier_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Supplier_ID, Value)
            NewDirtyCol(c_Supplier_ID)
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
    Public Property f_ManuLot() As String
        Get
            Return MyBase.GetValue(c_ManuLot)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_ManuLot, Value)
            NewDirtyCol(c_ManuLot)
        End Set
    End Property
    Public Property f_ManuDate() As Date
        Get
            Return MyBase.GetValue(c_ManuDate)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_ManuDate, Value)
            NewDirtyCol(c_ManuDate)
        End Set
    End Property
    Public Property f_IsFull() As Boolean
        Get
            Return MyBase.GetValue(c_IsFull)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_IsFull, Value)
            NewDirtyCol(c_IsFull)
        End Set
    End Property
    Public Property f_SMM_ID() As Long
        Get
            Return MyBase.GetValue(c_SMM_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMM_ID, Value)
            NewDirtyCol(c_SMM_ID)
        End Set
    End Property
    Public Property f_SMT_ID() As Long
        Get
            Return MyBase.GetValue(c_SMT_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SMT_ID, Value)
            NewDirtyCol(c_SMT_ID)
        End Set
    End Property
    Public Property f_LotID() As Long
        Get
            Return MyBase.GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_DII_ID() As Long
        Get
            Return MyBase.GetValue(c_DII_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DII_ID, Value)
            NewDirtyCol(c_DII_ID)
        End Set
    End Property
    Public Property f_DII_Date() As Date
        Get
            Return MyBase.GetValue(c_DII_Date)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_DII_Date, Value)
            NewDirtyCol(c_DII_Date)
        End Set
    End Property
    Public Property f_Freezed() As Boolean
        Get
            Return MyBase.GetValue(c_Freezed)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Freezed, Value)
            NewDirtyCol(c_Freezed)
        End Set
    End Property
    Public Property f_Box_Name() As String
        Get
            Return MyBase.GetValue(c_Box_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Box_Name, Value)
            NewDirtyCol(c_Box_Name)
        End Set
    End Property
    Public Property f_PWC_ID() As Integer
        Get
            Return MyBase.GetValue(c_PWC_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_PWC_ID, Value)
            NewDirtyCol(c_PWC_ID)
        End Set
    End Property
#End Region

#Region "关联对象"
    Private _objSML_ID As t_Supplier_Manu_Lot
    ''' <summary>
    ''' 对象:t_Supplier_Manu_Lot;外键:f_SML_ID. Loaded once.
    ''' </summary>
    Public Property objSML_ID As t_Supplier_Manu_Lot
        Get
            If _objSML_ID Is Nothing AndAlso f_SML_ID > 0 Then
                _objSML_ID = New t_Supplier_Manu_Lot(CLng(f_SML_ID))
            End If
            Return _objSML_ID
        End Get
        Set(value As t_Supplier_Manu_Lot)
            _objSML_ID = value
        End Set
    End Property
    Private _objSupplier_ID As t_Supplier
    ''' <summary>
    ''' 对象:t_Supplier;外键:f_Supplier_ID. Loaded once.
    ''' </summary>
    Public Property objSupplier_ID As t_Supplier
        Get
            If _objSupplier_ID Is Nothing AndAlso f_Supplier_ID > 0 Then
                _objSupplier_ID = New t_Supplier(CLng(f_Supplier_ID))
            End If
            Return _objSupplier_ID
        End Get
        Set(value As t_Supplier)
            _objSupplier_ID = value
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
    Private _objIV_ID As t_Item_Version
    ''' <summary>
    ''' 对象:t_Item_Version;外键:f_IV_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objIV_ID As t_Item_Version
        Get
            If _objIV_ID Is Nothing AndAlso f_IV_ID > 0 Then
                _objIV_ID = New t_Item_Version(MyBase.Op, f_IV_ID)
            End If
            Return _objIV_ID
        End Get
        Set(value As t_Item_Version)
            _objIV_ID = value
        End Set
    End Property
    Private _objDII_ID As t_DS_Item_Income
    ''' <summary>
    ''' 对象:t_DS_Item_Income;外键:f_DII_ID. Loaded once.
    ''' </summary>
    Public Property objDII_ID As t_DS_Item_Income
        Get
            If _objDII_ID Is Nothing AndAlso f_DII_ID > 0 Then
                _objDII_ID = New t_DS_Item_Income(CLng(f_DII_ID))
            End If
            Return _objDII_ID
        End Get
        Set(value As t_DS_Item_Income)
            _objDII_ID = value
        End Set
    End Property
#End Region

#Region "Field lists"
    ' The three box tables share one column order, that of DI_Box.en_Supplier_Manu_Lot_Item, so the
    ' field lists of all three (and DI_Box, which forwards to them) are given in that enum.
    ''' <summary>FV(i) is stored in column F(i) and marked dirty.</summary>
    Public Overloads Sub SetValue(F() As DI_Box.en_Supplier_Manu_Lot_Item, FV() As Object)
        For i As Integer = 0 To F.Length - 1
            SetValue_Dirty(mCols(F(i)), FV(i))
        Next
    End Sub
    ''' <summary>The columns of F as a comma list, for Update.</summary>
    Public Function FS(F() As DI_Box.en_Supplier_Manu_Lot_Item) As String
        Dim L As New List(Of String)
        For Each x In F
            L.Add(mCols(x))
        Next
        Return String.Join(",", L)
    End Function
    ''' <summary>Writes only the listed columns.</summary>
    Public Overloads Sub Update(F() As DI_Box.en_Supplier_Manu_Lot_Item)
        MyBase.Update(FS(F))
    End Sub
    Public Overloads Sub Update(T As SqlClient.SqlTransaction, F() As DI_Box.en_Supplier_Manu_Lot_Item)
        MyBase.Update(T, FS(F))
    End Sub
    Public Overloads Sub Update(mop As Op, F() As DI_Box.en_Supplier_Manu_Lot_Item)
        MyBase.Update(mop, FS(F))
    End Sub
    Public Overloads Sub Update(F As DI_Box.en_Supplier_Manu_Lot_Item)
        MyBase.Update(mCols(F))
    End Sub
    Public Overloads Sub Update(T As SqlClient.SqlTransaction, F As DI_Box.en_Supplier_Manu_Lot_Item)
        MyBase.Update(T, mCols(F))
    End Sub
    Public Overloads Sub Update(mop As Op, F As DI_Box.en_Supplier_Manu_Lot_Item)
        MyBase.Update(mop, mCols(F))
    End Sub
#End Region

#Region "构造函数"
    Protected Sub New()
        MyBase.New()
    End Sub
    Protected Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Protected Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "The box in a business unit (Bu)"
    ''' <summary>The box's stock row in the unit's box table of its level (t_Bu_Part_Box_Definition.Get_Box_Inv_Info).</summary>
    Protected MustOverride Function Get_Bu_Box_Inv(Def As t_Bu_Part_Box_Definition) As t_Bu_Part_Box_Base

    ''' <summary>Whether the box has a stock row in the unit's box table of its level.</summary>
    Public Function Check_Bu_Box_Inv_Exist(B As Bu) As Boolean
        If B.Part_Box_Definition Is Nothing Then Return False
        Return Get_Bu_Box_Inv(B.Part_Box_Definition).IDValue > 0
    End Function

    ''' <summary>Whether the box is in the unit's stock with nothing left in it.</summary>
    Public Function Check_Box_Inv_Empty(B As Bu) As Boolean
        If B.Part_Box_Definition Is Nothing Then Return False
        Dim Inv = Get_Bu_Box_Inv(B.Part_Box_Definition)
        Return Inv.IDValue > 0 AndAlso (Inv.f_Empty OrElse Inv.f_Left_Qty <= 0)
    End Function

    ''' <summary>
    ''' Issues of the box to production lines of the unit that the line has not signed for
    ''' yet (MPIWC_ISS rows not Accepted); the issue names the box in the column of its level (IDCol).
    ''' </summary>
    Public Function Get_Iss_Open(B As Bu) As DataTable
        Return ERP_Sql.PTable("Select I.MI_ID, I.MIS_ID, I.MPIWC_ID, P_WC.WC_Name As 生产线, I.LotNo As 批次, I.Qty As 数量, I.Unit As 单位, " &
                           "I.ISS_Moment As 投料时刻, I.Issuer_name As 投料员 From MPIWC_ISS As I Left Join P_WC On P_WC.WC_ID=I.WC_ID " &
                           "Where I.Bu_ID=@p0 And I." & IDCol & "=@p1 And IsNull(I.Accepted,0)=0 Order By I.ISS_Moment", B.ID, IDValue)
    End Function

    ''' <summary>
    ''' The unit's deliveries that sent the box out for repair and have not come back
    ''' (WSS_Case Rework, not DII_Reworked).
    ''' </summary>
    Public Function Get_Out_Rework(B As Bu) As DataTable
        Return ERP_Sql.PTable("Select D.DII_ID, D.DII_Date As 日期, D.Supplier_Name As 维修方, D.DII_Qty As 数量, D.DII_Unit As 单位 " &
                           "From DS_Item_Income_Item As DI Inner Join DS_Item_Income As D On D.DII_ID=DI.DII_ID " &
                           "Where DI.Bu_ID=@p0 And DI." & IDCol & "=@p1 And D.WSS_Case=@p2" &
                           " And IsNull(D.DII_Reworked,0)=0 And IsNull(D.Deleted,0)=0 Order By D.DII_Date", B.ID, IDValue, CInt(t_DS_Item_Income_Case.enWSS_Case.Rework))
    End Function
#End Region
End Class
