''' <summary>Table: Supplier_Manu_Top_Box (t_Supplier_Manu_Top_Box)
''' A top box (pallet) of a supplier delivery, holding middle boxes or lot packages; DII_ID names
''' the incoming delivery. The three box tables share one layout and column order (that of
''' DI_Box.en_Supplier_Manu_Lot_Item); SMLI_ID and SMM_ID stay 0 here.
''' </summary>
Public Partial Class t_Supplier_Manu_Top_Box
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
    Public Const c_Used As String = "Used"
    Public Const c_UsedDate As String = "UsedDate"
    Public Const c_SMM_ID As String = "SMM_ID"
    Public Const c_SMT_ID As String = "SMT_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_DII_ID As String = "DII_ID"
    Public Const c_DII_Date As String = "DII_Date"
    Public Const c_Freezed As String = "Freezed"
    Public Const c_Box_Name As String = "Box_Name"
    Public Const c_PWC_ID As String = "PWC_ID"
    Public Const c_MPIWC_ID As String = "MPIWC_ID"
    Public Const c_Code2 As String = "Code2"
    Public Const c_IsReworked As String = "IsReworked"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "SMLI_ID,SML_ID,No,IQty,Code,Supplier_ID,Item_ID,IV_ID,ManuLot,ManuDate,IsFull,Used,UsedDate,SMM_ID,SMT_ID,LotID,DII_ID,DII_Date,Freezed,Box_Name,PWC_ID,MPIWC_ID,Code2,IsReworked"
    Public Const cl_Field_C As String = "SMLI_ID,SML_ID,No,IQty,Code,Supplier_ID,Item_ID,IV_ID,ManuLot,ManuDate,IsFull,Used,UsedDate,SMM_ID,SMT_ID,LotID,DII_ID,DII_Date,Freezed,Box_Name,PWC_ID,MPIWC_ID,Code2,IsReworked"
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
    Dim mTable As String = "Supplier_Manu_Top_Box"

    Private Shared ReadOnly mIDCol As String = c_SMT_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Supplier_Manu_Top_Box; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"smli_id", "sml_id", "no", "iqty", "code", "supplier_id", "item_id", "iv_id", "manulot", "manudate", "isfull", "used", "useddate", "smm_id", "smt_id", "lotid", "dii_id", "dii_date", "freezed", "box_name", "pwc_id", "mpiwc_id", "code2", "isreworked"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Supplier_Manu_Top_Box.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Supplier_Manu_Top_Box"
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

    Public Function GetColName(index As en_Supplier_Manu_Top_Box)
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
    Public Property f_Used() As Boolean
        Get
            Return MyBase.GetValue(c_Used)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Used, Value)
            NewDirtyCol(c_Used)
        End Set
    End Property
    Public Property f_UsedDate() As Date
        Get
            Return MyBase.GetValue(c_UsedDate)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_UsedDate, Value)
            NewDirtyCol(c_UsedDate)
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
    Public Property f_MPIWC_ID() As Long
        Get
            Return MyBase.GetValue(c_MPIWC_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_MPIWC_ID, Value)
            NewDirtyCol(c_MPIWC_ID)
        End Set
    End Property
    Public Property f_Code2() As String
        Get
            Return MyBase.GetValue(c_Code2)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Code2, Value)
            NewDirtyCol(c_Code2)
        End Set
    End Property
    Public Property f_IsReworked() As Boolean
        Get
            Return MyBase.GetValue(c_IsReworked)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_IsReworked, Value)
            NewDirtyCol(c_IsReworked)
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
    Public Sub New(T As SqlClient.SqlTransaction, ID As Long)
        MyBase.New(T, ID)
    End Sub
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

#Region "Functions"
    ''' <summary>
    ''' The incoming-goods line (DS_Item_Income_Item) this top box was registered under;
    ''' Nothing when it has none.
    ''' </summary>
    Public Function Get_DIII() As t_DS_Item_Income_Item
        Return t_DS_Item_Income_Item.Get_DIII(0, 0, f_SMT_ID)
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Supplier_Manu_Top_Box
        e_SMLI_ID = 0
        e_SML_ID
        e_No
        e_IQty
        e_Code
        e_Supplier_ID
        e_Item_ID
        e_IV_ID
        e_ManuLot
        e_ManuDate
        e_IsFull
        e_Used
        e_UsedDate
        e_SMM_ID
        e_SMT_ID
        e_LotID
        e_DII_ID
        e_DII_Date
        e_Freezed
        e_Box_Name
        e_PWC_ID
        e_MPIWC_ID
        e_Code2
        e_IsReworked
    End Enum
#End Region
End Class
