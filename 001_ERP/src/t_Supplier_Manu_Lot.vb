''' <summary>Table: Supplier_Manu_Lot (t_Supplier_Manu_Lot)
''' A production lot registered with its packages (Supplier_Manu_Lot_Item rows with this SML_ID):
''' of a supplier, or of a work centre (PWC_ID) for goods a line sends back. It records how the goods
''' came in (WSS_Case), the packing style (IBS_*) and, once the delivery is made, DII_ID.
''' </summary>
Public Class t_Supplier_Manu_Lot
    Inherits BaseTable

    ''' <summary>
    ''' Column names as the database spells them; every f_ property below reads and writes its value
    ''' under one of these keys, and op_Insert_Supplier_Manu_Lot fills them through those
    ''' properties.
    ''' </summary>
    Public Const c_SML_ID As String = "SML_ID"
    Public Const c_DII_ID As String = "DII_ID"
    Public Const c_WSS_Case As String = "WSS_Case"
    Public Const c_Supplier_ID As String = "Supplier_ID"
    Public Const c_Supplier_Name As String = "Supplier_Name"
    Public Const c_PWC_ID As String = "PWC_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_ManuLot As String = "ManuLot"
    Public Const c_ManuDate As String = "ManuDate"
    Public Const c_IBS_ID As String = "IBS_ID"
    Public Const c_IBS_N1 As String = "IBS_N1"
    Public Const c_IBS_N2 As String = "IBS_N2"
    Public Const c_IBS_N3 As String = "IBS_N3"
    Public Const c_IBS_Total_Qty As String = "IBS_Total_Qty"
    Public Const c_Package_Description As String = "Package_Description"
    Public Const c_Qty As String = "Qty"
    Public Const c_Remark As String = "Remark"
    Public Const c_Insert_Time As String = "Insert_Time"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "SML_ID,DII_ID,WSS_Case,Supplier_ID,Supplier_Name,PWC_ID,Item_ID,IV_ID,ManuLot,ManuDate,IBS_ID,IBS_N1,IBS_N2,IBS_N3,IBS_Total_Qty,Package_Description,Qty,Remark,Insert_Time"
    ''' <summary>
    ''' Identical to cl_Field in this table; s_F returns cl_Field and s_F_C returns this one.
    ''' </summary>
    Public Const cl_Field_C As String = "SML_ID,DII_ID,WSS_Case,Supplier_ID,Supplier_Name,PWC_ID,Item_ID,IV_ID,ManuLot,ManuDate,IBS_ID,IBS_N1,IBS_N2,IBS_N3,IBS_Total_Qty,Package_Description,Qty,Remark,Insert_Time"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' Backing fields for the overridable Default_ConnectionString and Default_DataBase; nothing in
    ''' this class assigns them except those setters.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Supplier_Manu_Lot"

    ''' <summary>
    ''' SML_ID is the key column that IDCol reports, and each Supplier_Manu_Lot_Item row copies it
    ''' as f_SML_ID to point at its lot.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_SML_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Supplier_Manu_Lot; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"sml_id", "dii_id", "wss_case", "supplier_id", "supplier_name", "pwc_id", "item_id", "iv_id", "manulot", "manudate", "ibs_id", "ibs_n1", "ibs_n2", "ibs_n3", "ibs_total_qty", "package_description", "qty", "remark", "insert_time"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Supplier_Manu_Lot.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Supplier_Manu_Lot"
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
    ''' Uses the enum value as a list index, e.g. en_Supplier_Manu_Lot.e_ManuLot is 8, which gives
    ''' "manulot"; the result is lower case, unlike the c_ constants.
    ''' </summary>
    Public Function GetColName(index As en_Supplier_Manu_Lot)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Every f_ property follows this pattern: the getter converts what GetValue holds for the
    ''' column to the property type, and the setter stores through SetValue and then calls
    ''' NewDirtyCol so the column is recorded as changed.
    ''' </summary>
    Public Property f_SML_ID() As Long
        Get
            Return MyBase.GetValue(c_SML_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_SML_ID, Value)
            NewDirtyCol(c_SML_ID)
        End Set
    End Property
    ''' <summary>
    ''' op_Insert_Supplier_Manu_Lot does not assign DII_ID.
    ''' </summary>
    Public Property f_DII_ID() As Long
        Get
            Return MyBase.GetValue(c_DII_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DII_ID, Value)
            NewDirtyCol(c_DII_ID)
        End Set
    End Property
    ''' <summary>
    ''' Holds the t_DS_Item_Income_Case.enWSS_Case value as an Integer, which
    ''' op_Insert_Supplier_Manu_Lot stores with CInt.
    ''' </summary>
    Public Property f_WSS_Case() As Integer
        Get
            Return MyBase.GetValue(c_WSS_Case)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_WSS_Case, Value)
            NewDirtyCol(c_WSS_Case)
        End Set
    End Property
    ''' <summary>
    ''' op_Insert_Supplier_Manu_Lot never assigns Supplier_ID; for a work-centre lot it puts the
    ''' work centre's name into Supplier_Name instead.
    ''' </summary>
    Public Property f_Supplier_ID() As Integer
        Get
            Return MyBase.GetValue(c_Supplier_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Supplier_ID, Value)
            NewDirtyCol(c_Supplier_ID)
        End Set
    End Property
    Public Property f_Supplier_Name() As String
        Get
            Return MyBase.GetValue(c_Supplier_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Supplier_Name, Value)
            NewDirtyCol(c_Supplier_Name)
        End Set
    End Property
    ''' <summary>
    ''' Set from WC.f_WC_ID only when a work centre is passed, and each package of that lot gets the
    ''' same value.
    ''' </summary>
    Public Property f_PWC_ID() As Integer
        Get
            Return MyBase.GetValue(c_PWC_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_PWC_ID, Value)
            NewDirtyCol(c_PWC_ID)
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
    ''' <summary>
    ''' Holds the t_Item_Box_Style.enBox_Style value as an Integer; op_Insert_Supplier_Manu_Lot
    ''' copies IBS_N1 to IBS_N3 and IBS_Total_Qty from the caller without checking them against it.
    ''' </summary>
    Public Property f_IBS_ID() As Integer
        Get
            Return MyBase.GetValue(c_IBS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IBS_ID, Value)
            NewDirtyCol(c_IBS_ID)
        End Set
    End Property
    Public Property f_IBS_N1() As Integer
        Get
            Return MyBase.GetValue(c_IBS_N1)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IBS_N1, Value)
            NewDirtyCol(c_IBS_N1)
        End Set
    End Property
    Public Property f_IBS_N2() As Integer
        Get
            Return MyBase.GetValue(c_IBS_N2)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IBS_N2, Value)
            NewDirtyCol(c_IBS_N2)
        End Set
    End Property
    Public Property f_IBS_N3() As Integer
        Get
            Return MyBase.GetValue(c_IBS_N3)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IBS_N3, Value)
            NewDirtyCol(c_IBS_N3)
        End Set
    End Property
    ''' <summary>
    ''' Decimal here, while op_Insert_Supplier_Manu_Lot takes IBS_Total_Qty as an Integer and widens
    ''' it on assignment.
    ''' </summary>
    Public Property f_IBS_Total_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_IBS_Total_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_IBS_Total_Qty, Value)
            NewDirtyCol(c_IBS_Total_Qty)
        End Set
    End Property
    Public Property f_Package_Description() As String
        Get
            Return MyBase.GetValue(c_Package_Description)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Package_Description, Value)
            NewDirtyCol(c_Package_Description)
        End Set
    End Property
    ''' <summary>
    ''' The whole lot quantity; op_Insert_Supplier_Manu_Lot stores it only when it equals the sum of
    ''' count times quantity over Packages.
    ''' </summary>
    Public Property f_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return MyBase.GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property
    Public Property f_Insert_Time() As Date
        Get
            Return MyBase.GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' The constructors only forward to BaseTable; op_Insert_Supplier_Manu_Lot builds its new rows
    ''' with the parameterless one.
    ''' </summary>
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

#Region "Shared"
    ''' <summary>
    ''' Registers a lot of an item version with its packages: one Supplier_Manu_Lot and, for each
    ''' (count, quantity) of Packages, that many lot packages (Supplier_Manu_Lot_Item) of that
    ''' quantity, numbered from 1, each with its label text (RaldatecBarcode) in Code. Qty is the
    ''' whole quantity and must equal the packages' sum; N is the number of packages. WC is the
    ''' work centre the goods come from (Nothing for a supplier). Returns the committed Op with the
    ''' new lot in OP_Result_Object, or Nothing when it failed (nothing is stored).
    ''' </summary>
    Public Shared Function op_Insert_Supplier_Manu_Lot(WSS_Case As t_DS_Item_Income_Case.enWSS_Case, Item_ID As Integer, IV_ID As Integer,
                                                      ManuLot As String, ManuDate As Date, Box_Style As t_Item_Box_Style.enBox_Style,
                                                      IBS_N1 As Integer, IBS_N2 As Integer, IBS_N3 As Integer, IBS_Total_Qty As Integer,
                                                      Package_Description As String, Qty As Decimal, N As Integer,
                                                      Packages As List(Of Tuple(Of Integer, Decimal)), Remark As String, WC As t_P_WC) As Op
        ' Validation runs before any Op exists, so rejected input returns Nothing with nothing
        ' written; Packages must not be Nothing, because this loop sits outside the Try and an
        ' exception here reaches the caller.
        Dim Count As Integer = 0
        Dim Sum As Decimal = 0
        For Each P In Packages
            Count += P.Item1
            ' Item1 is a package count and Item2 the quantity per package, so Sum is the total
            ' quantity; Integer times Decimal gives a Decimal, and the comparison with Qty below
            ' is exact.
            Sum += P.Item1 * P.Item2
        Next
        ' Example: Packages {(3, 100), (1, 40)} gives Count 4 and Sum 340, so only N = 4 with Qty
        ' = 340 passes; an empty list gives Count 0, which is turned away either by Count <> N or
        ' by N <= 0.
        If Count <> N OrElse Sum <> Qty OrElse N <= 0 Then Return Nothing
        Dim mop As Op = Nothing
        Try
            ' All inserts and the Code updates below go through this one Op, which is committed
            ' only after the last package; any exception before that goes to Op.AfterFail, with
            ' mop still Nothing if this constructor itself threw.
            mop = New Op(0, "op_Insert_Supplier_Manu_Lot", False, False, "")
            Dim L As New t_Supplier_Manu_Lot
            L.f_WSS_Case = CInt(WSS_Case)
            L.f_Item_ID = Item_ID
            L.f_IV_ID = IV_ID
            L.f_ManuLot = ManuLot
            L.f_ManuDate = ManuDate
            L.f_IBS_ID = CInt(Box_Style)
            L.f_IBS_N1 = IBS_N1
            L.f_IBS_N2 = IBS_N2
            L.f_IBS_N3 = IBS_N3
            L.f_IBS_Total_Qty = IBS_Total_Qty
            L.f_Package_Description = Package_Description
            L.f_Qty = Qty
            L.f_Remark = Remark
            ' Only a work-centre lot gets PWC_ID and a Supplier_Name (the work centre's name); for
            ' a supplier lot (WC Nothing) both are left unset here.
            If WC IsNot Nothing Then
                L.f_PWC_ID = WC.f_WC_ID
                L.f_Supplier_Name = WC.f_WC_Name
            End If
            ' Set before Insert so the timestamp is part of the inserted row.
            L.f_Insert_Time = DC.Get_Db_Now()
            ' The lot must be inserted before the loop, because each package takes L.IDValue as
            ' its SML_ID.
            L.Insert(mop)
            ' No keeps counting across all Packages entries, so packages are numbered 1 to N
            ' without gaps: for {(3, 100), (1, 40)}, packages 1 to 3 hold 100 and package 4 holds
            ' 40.
            Dim No As Integer = 0
            For Each P In Packages
                For k As Integer = 1 To P.Item1
                    No += 1
                    Dim I As New t_Supplier_Manu_Lot_Item
                    I.f_SML_ID = L.IDValue
                    I.f_No = No
                    I.f_IQty = P.Item2
                    I.f_Item_ID = Item_ID
                    I.f_IV_ID = IV_ID
                    I.f_ManuLot = ManuLot
                    I.f_ManuDate = ManuDate
                    ' A package counts as full when its quantity equals that of the first Packages
                    ' entry, so the order of Packages matters: in the example above packages 1 to
                    ' 3 are full and package 4 is not.
                    I.f_IsFull = (P.Item2 = Packages(0).Item2)
                    If WC IsNot Nothing Then I.f_PWC_ID = WC.f_WC_ID
                    I.f_Box_Name = Package_Description
                    ' The package is inserted before its Code is built, since the label text is
                    ' made from the stored package; only c_Code is then written back, through the
                    ' same Op.
                    I.Insert(mop)
                    I.f_Code = RaldatecBarcode.Code_Supplier_Manu_Lot_Package(I)
                    I.Update(mop, t_Supplier_Manu_Lot_Item.c_Code)
                Next
            Next
            ' OP_Result carries the lot's key and OP_Result_Object carries the lot itself; both
            ' are set before Commit so that the returned Op holds them.
            mop.OP_Result = L.IDValue
            mop.OP_Result_Object = L
            mop.Commit()
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            Return Nothing
        End Try
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Supplier_Manu_Lot
        ''' <summary>
        ''' e_SML_ID = 0 lines the remaining members 1 to 18 up with mCols and cl_Field, so a new
        ''' column must be added at the same position in all three.
        ''' </summary>
        e_SML_ID = 0
        e_DII_ID
        e_WSS_Case
        e_Supplier_ID
        e_Supplier_Name
        e_PWC_ID
        e_Item_ID
        e_IV_ID
        e_ManuLot
        e_ManuDate
        e_IBS_ID
        e_IBS_N1
        e_IBS_N2
        e_IBS_N3
        e_IBS_Total_Qty
        e_Package_Description
        e_Qty
        e_Remark
        e_Insert_Time
    End Enum
#End Region
End Class
