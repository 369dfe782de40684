' Wraps one supplier-manufacture box record that may sit at one of three levels: top box, middle
' box or lot item. It exposes that record through one fixed set of columns and methods. The
' constructors store up to three table objects and set myBoxLevel to the most specific one
' supplied. theBox turns that level back into the active object. Every field property, update and
' query then goes through Exe_Func, Exe_Sub or Get_Property/Set_Property on that one object, so
' the same caller code works whichever level the box is.
Imports DataControl
<Serializable()> _
Public Class DI_Box
    ''' <summary>
    ''' Only the field matching myBoxLevel is ever read by theBox; the other two may still hold
    ''' objects but are ignored.
    ''' </summary>
    Dim mSMT As t_Supplier_Manu_Top_Box
    Dim mSMM As t_Supplier_Manu_Middle_Box
    Dim mSMLi As t_Supplier_Manu_Lot_Item

    ''' <summary>
    ''' Table, IDCol and IDValue are read by name from the active box, so their values change with
    ''' myBoxLevel rather than being fixed for this class.
    ''' </summary>
    Public ReadOnly Property Table As String
        Get
            Return theBox.Get_Property("Table")
        End Get
    End Property
    Public ReadOnly Property IDCol As String
        Get
            Return theBox.Get_Property("IDCol")
        End Get
    End Property
    Public ReadOnly Property IDValue As Long
        Get
            Return theBox.Get_Property("IDValue")
        End Get
    End Property
    ''' <summary>
    ''' Member order matches the lowercase names in mCols position by position, e.g. e_SMLI_ID is 0
    ''' and "smli_id" is item 0, while e_IsReworked is 23 and "isreworked" is the last item.
    ''' </summary>
    Public Enum en_Supplier_Manu_Lot_Item
        e_SMLI_ID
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
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"smli_id", "sml_id", "no", "iqty", "code", "supplier_id", "item_id", "iv_id", "manulot", "manudate", "isfull", "used", "useddate", "smm_id", "smt_id", "lotid", "dii_id", "dii_date", "freezed", "box_name", "pwc_id", "mpiwc_id", "code2", "isreworked"})
    ''' <summary>
    ''' Cols returns the active box's own column list, not mCols.
    ''' </summary>
    Public ReadOnly Property Cols As List(Of String)
        Get
            Return theBox.Get_Property("Cols")
        End Get
    End Property
    ''' <summary>
    ''' The enum value is handed over unchanged, so mapping it to a name depends on the active box
    ''' accepting this enum.
    ''' </summary>
    Public Function GetColName(index As en_Supplier_Manu_Lot_Item)
        Return Exe_Func("GetColName", index)
    End Function

#Region "self-build field"
    Public Sub IniFieldAlias()
    End Sub
    ''' <summary>
    ''' Each f_ property passes its column name as a string. That name must exist on whichever table
    ''' is active, since one property serves all three levels.
    ''' </summary>
    Public Property f_SMLI_ID As Long
        Get
            Return Exe_Func("GetValue", "SMLI_ID")
        End Get
        Set(ByVal value As Long)
            ' The value is stored first and only then is the column marked dirty. A later Update
            ' can then pick up both the new value and the change.
            Exe_Sub("SetValue", "SMLI_ID", value)
            Exe_Sub("NewDirtyCol", "SMLI_ID")
        End Set
    End Property
    Public Property f_SML_ID As Long
        Get
            Return Exe_Func("GetValue", "SML_ID")
        End Get
        Set(ByVal value As Long)
            Exe_Sub("SetValue", "SML_ID", value)
            Exe_Sub("NewDirtyCol", "SML_ID")
        End Set
    End Property
    Public Property f_No As Integer
        Get
            Return Exe_Func("GetValue", "No")
        End Get
        Set(ByVal value As Integer)
            Exe_Sub("SetValue", "No", value)
            Exe_Sub("NewDirtyCol", "No")
        End Set
    End Property
    Public Property f_IQty As Decimal
        Get
            Return Exe_Func("GetValue", "IQty")
        End Get
        Set(ByVal value As Decimal)
            Exe_Sub("SetValue", "IQty", value)
            Exe_Sub("NewDirtyCol", "IQty")
        End Set
    End Property
    Public Property f_Code As String
        Get
            Return Exe_Func("GetValue", "Code")
        End Get
        Set(ByVal value As String)
            Exe_Sub("SetValue", "Code", value)
            Exe_Sub("NewDirtyCol", "Code")
        End Set
    End Property
    Public Property f_Supplier_ID As Integer
        Get
            Return Exe_Func("GetValue", "Supplier_ID")
        End Get
        Set(ByVal value As Integer)
            Exe_Sub("SetValue", "Supplier_ID", value)
            Exe_Sub("NewDirtyCol", "Supplier_ID")
        End Set
    End Property
    Public Property f_Item_ID As Integer
        Get
            Return Exe_Func("GetValue", "Item_ID")
        End Get
        Set(ByVal value As Integer)
            Exe_Sub("SetValue", "Item_ID", value)
            Exe_Sub("NewDirtyCol", "Item_ID")
        End Set
    End Property
    Public Property f_IV_ID As Integer
        Get
            Return Exe_Func("GetValue", "IV_ID")
        End Get
        Set(ByVal value As Integer)
            Exe_Sub("SetValue", "IV_ID", value)
            Exe_Sub("NewDirtyCol", "IV_ID")
        End Set
    End Property
    Public Property f_ManuLot As String
        Get
            Return Exe_Func("GetValue", "ManuLot")
        End Get
        Set(ByVal value As String)
            Exe_Sub("SetValue", "ManuLot", value)
            Exe_Sub("NewDirtyCol", "ManuLot")
        End Set
    End Property
    Public Property f_ManuDate As Date
        Get
            Return Exe_Func("GetValue", "ManuDate")
        End Get
        Set(ByVal value As Date)
            Exe_Sub("SetValue", "ManuDate", value)
            Exe_Sub("NewDirtyCol", "ManuDate")
        End Set
    End Property
    Public Property f_IsFull As Boolean
        Get
            Return Exe_Func("GetValue", "IsFull")
        End Get
        Set(ByVal value As Boolean)
            Exe_Sub("SetValue", "IsFull", value)
            Exe_Sub("NewDirtyCol", "IsFull")
        End Set
    End Property
    Public Property f_Used As Boolean
        Get
            Return Exe_Func("GetValue", "Used")
        End Get
        Set(ByVal value As Boolean)
            Exe_Sub("SetValue", "Used", value)
            Exe_Sub("NewDirtyCol", "Used")
        End Set
    End Property
    Public Property f_UsedDate As Date
        Get
            Return Exe_Func("GetValue", "UsedDate")
        End Get
        Set(ByVal value As Date)
            Exe_Sub("SetValue", "UsedDate", value)
            Exe_Sub("NewDirtyCol", "UsedDate")
        End Set
    End Property
    Public Property f_SMM_ID As Long
        Get
            Return Exe_Func("GetValue", "SMM_ID")
        End Get
        Set(ByVal value As Long)
            Exe_Sub("SetValue", "SMM_ID", value)
            Exe_Sub("NewDirtyCol", "SMM_ID")
        End Set
    End Property
    Public Property f_SMT_ID As Long
        Get
            Return Exe_Func("GetValue", "SMT_ID")
        End Get
        Set(ByVal value As Long)
            Exe_Sub("SetValue", "SMT_ID", value)
            Exe_Sub("NewDirtyCol", "SMT_ID")
        End Set
    End Property
    Public Property f_LotID As Long
        Get
            Return Exe_Func("GetValue", "LotID")
        End Get
        Set(ByVal value As Long)
            Exe_Sub("SetValue", "LotID", value)
            Exe_Sub("NewDirtyCol", "LotID")
        End Set
    End Property
    Public Property f_DII_ID As Long
        Get
            Return Exe_Func("GetValue", "DII_ID")
        End Get
        Set(ByVal value As Long)
            Exe_Sub("SetValue", "DII_ID", value)
            Exe_Sub("NewDirtyCol", "DII_ID")
        End Set
    End Property
    Public Property f_DII_Date As Date
        Get
            Return Exe_Func("GetValue", "DII_Date")
        End Get
        Set(ByVal value As Date)
            Exe_Sub("SetValue", "DII_Date", value)
            Exe_Sub("NewDirtyCol", "DII_Date")
        End Set
    End Property
    Public Property f_Freezed As Boolean
        Get
            Return Exe_Func("GetValue", "Freezed")
        End Get
        Set(ByVal value As Boolean)
            Exe_Sub("SetValue", "Freezed", value)
            Exe_Sub("NewDirtyCol", "Freezed")
        End Set
    End Property
    Public Property f_Box_Name As String
        Get
            Return Exe_Func("GetValue", "Box_Name")
        End Get
        Set(ByVal value As String)
            Exe_Sub("SetValue", "Box_Name", value)
            Exe_Sub("NewDirtyCol", "Box_Name")
        End Set
    End Property
    Public Property f_PWC_ID As Integer
        Get
            Return Exe_Func("GetValue", "PWC_ID")
        End Get
        Set(ByVal value As Integer)
            Exe_Sub("SetValue", "PWC_ID", value)
            Exe_Sub("NewDirtyCol", "PWC_ID")
        End Set
    End Property
    Public Property f_MPIWC_ID As Long
        Get
            Return Exe_Func("GetValue", "MPIWC_ID")
        End Get
        Set(ByVal value As Long)
            Exe_Sub("SetValue", "MPIWC_ID", value)
            Exe_Sub("NewDirtyCol", "MPIWC_ID")
        End Set
    End Property
    Public Property f_Code2 As String
        Get
            Return Exe_Func("GetValue", "Code2")
        End Get
        Set(ByVal value As String)
            Exe_Sub("SetValue", "Code2", value)
            Exe_Sub("NewDirtyCol", "Code2")
        End Set
    End Property
    Public Property f_IsReworked As Boolean
        Get
            Return Exe_Func("GetValue", "IsReworked")
        End Get
        Set(ByVal value As Boolean)
            Exe_Sub("SetValue", "IsReworked", value)
            Exe_Sub("NewDirtyCol", "IsReworked")
        End Set
    End Property

    ''' <summary>
    ''' The obj properties store related objects by name on the active box through Set_Property.
    ''' Unlike the f_ setters, they do not mark any column dirty.
    ''' </summary>
    Public Property objSML_ID As t_Supplier_Manu_Lot
        Get
            Return theBox.Get_Property("objSML_ID")
        End Get
        Set(ByVal value As t_Supplier_Manu_Lot)
            theBox.Set_Property("objSML_ID", value)
        End Set
    End Property
    Public Property objSupplier_ID As t_Supplier
        Get
            Return theBox.Get_Property("objSupplier_ID")
        End Get
        Set(ByVal value As t_Supplier)
            theBox.Set_Property("objSupplier_ID", value)
        End Set
    End Property
    Public Property objItem_ID As t_Item
        Get
            Return theBox.Get_Property("objItem_ID")
        End Get
        Set(ByVal value As t_Item)
            theBox.Set_Property("objItem_ID", value)
        End Set
    End Property
    Public Property objIV_ID As t_Item_Version
        Get
            Return theBox.Get_Property("objIV_ID")
        End Get
        Set(ByVal value As t_Item_Version)
            theBox.Set_Property("objIV_ID", value)
        End Set
    End Property
    Public Property objDII_ID As t_DS_Item_Income
        Get
            Return theBox.Get_Property("objDII_ID")
        End Get
        Set(ByVal value As t_DS_Item_Income)
            theBox.Set_Property("objDII_ID", value)
        End Set
    End Property
#End Region
    ''' <summary>
    ''' F and FV are passed as two parallel arrays, so FV(i) is the value meant for column F(i).
    ''' </summary>
    Public Sub SetValue(F() As en_Supplier_Manu_Lot_Item, FV() As Object)
        Exe_Sub("SetValue", F, FV)
    End Sub
    ''' <summary>
    ''' All Update overloads pass their arguments in the same order they arrive. The variants differ
    ''' only in whether a transaction or an Op goes first and whether one column or an array is
    ''' given.
    ''' </summary>
    Public Sub Update(F() As en_Supplier_Manu_Lot_Item)
        Exe_Sub("Update", F)
    End Sub
    Public Sub Update(T As SqlClient.SqlTransaction, F() As en_Supplier_Manu_Lot_Item)
        Exe_Sub("Update", T, F)
    End Sub
    Public Sub Update(mop As Op, F() As en_Supplier_Manu_Lot_Item)
        Exe_Sub("Update", mop, F)
    End Sub
    Public Sub Update(F As en_Supplier_Manu_Lot_Item)
        Exe_Sub("Update", F)
    End Sub
    Public Sub Update(T As SqlClient.SqlTransaction, F As en_Supplier_Manu_Lot_Item)
        Exe_Sub("Update", T, F)
    End Sub
    Public Sub Update(mop As Op, F As en_Supplier_Manu_Lot_Item)
        Exe_Sub("Update", mop, F)
    End Sub
    ''' <summary>
    ''' Returns whatever string the active box builds from the given column list.
    ''' </summary>
    Public Function FS(F() As en_Supplier_Manu_Lot_Item) As String
        Return Exe_Func("FS", F)
    End Function

    ''' <summary>
    ''' Decides which stored object theBox returns; both constructors set it.
    ''' </summary>
    Public Property myBoxLevel As Box_Level
    ''' <summary>
    ''' Checks run top, then middle, then lot item, so the last positive ID wins. New(5, 7, 0)
    ''' creates both a top and a middle object, but the level ends as Middle and theBox returns the
    ''' middle box.
    ''' </summary>
    Public Sub New(_SMT_ID As Long, _SMM_ID As Long, _SMLI_ID As Long)
        ' Zero or negative IDs are skipped, so no table object is built for them.
        If _SMT_ID > 0 Then
            mSMT = New t_Supplier_Manu_Top_Box(_SMT_ID)
            myBoxLevel = Box_Level.Top
        End If
        If _SMM_ID > 0 Then
            mSMM = New t_Supplier_Manu_Middle_Box(_SMM_ID)
            myBoxLevel = Box_Level.Middle
        End If
        ' A positive lot item ID overrides any level set above, whatever the other two IDs are.
        If _SMLI_ID > 0 Then
            mSMLi = New t_Supplier_Manu_Lot_Item(_SMLI_ID)
            myBoxLevel = Box_Level.Basic
        End If
    End Sub

    ''' <summary>
    ''' Same priority as the ID constructor, but it tests for Nothing instead of a positive ID. It
    ''' keeps the given object references rather than loading new ones.
    ''' </summary>
    Public Sub New(_SMT As t_Supplier_Manu_Top_Box, _SMM As t_Supplier_Manu_Middle_Box, _SMLI As t_Supplier_Manu_Lot_Item)
        If _SMT IsNot Nothing Then
            mSMT = _SMT
            myBoxLevel = Box_Level.Top
        End If
        If _SMM IsNot Nothing Then
            mSMM = _SMM
            myBoxLevel = Box_Level.Middle
        End If
        ' If all three arguments are Nothing, no field is assigned, so theBox yields Nothing
        ' whatever value myBoxLevel keeps.
        If _SMLI IsNot Nothing Then
            mSMLi = _SMLI
            myBoxLevel = Box_Level.Basic
        End If
    End Sub

    ''' <summary>
    ''' Every forwarding member calls this on each use, so changing myBoxLevel later redirects all
    ''' of them at once.
    ''' </summary>
    Public Function theBox() As DataControl.BaseTable
        Select Case myBoxLevel
            Case Box_Level.Top
                Return mSMT
            Case Box_Level.Middle
                Return mSMM
            Case Box_Level.Basic
                Return mSMLi
        End Select
        ' Reached only when myBoxLevel matches none of the three cases.
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the SMT ID only when this is a top box. A middle box gives 0 here even if its own
    ''' table has an SMT_ID column; the same rule holds for Get_SMM_ID and Get_SMLi_ID at their
    ''' levels.
    ''' </summary>
    Public Function Get_SMT_ID() As Long
        If myBoxLevel = Box_Level.Top Then
            Return f_SMT_ID
        Else
            Return 0
        End If
    End Function
    Public Function Get_SMM_ID() As Long
        If myBoxLevel = Box_Level.Middle Then
            Return f_SMM_ID
        Else
            Return 0
        End If
    End Function
    Public Function Get_SMLi_ID() As Long
        If myBoxLevel = Box_Level.Basic Then
            Return f_SMLI_ID
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Passes the active box, the function name and the argument array to DC.Exe_Func and returns
    ''' its result untyped. Callers such as the f_ getters depend on the result converting to their
    ''' declared type.
    ''' </summary>
    Public Function Exe_Func(ByVal FuncName As String, ByVal ParamArray Pi() As Object) As Object
        Return DC.Exe_Func(theBox, FuncName, Pi)
    End Function

    ''' <summary>
    ''' Same forwarding as Exe_Func for members that return nothing: the active box, the name and
    ''' the arguments go to DC.Exe_Sub.
    ''' </summary>
    Public Sub Exe_Sub(ByVal SubName As String, ByVal ParamArray Pi() As Object)
        DC.Exe_Sub(theBox, SubName, Pi)
    End Sub

    ''' <summary>
    ''' Uses the active box's own IDValue as the argument, so the check runs for whichever level is
    ''' current.
    ''' </summary>
    Public Function IDExistAndFill() As Boolean
        Return Exe_Func("IDExistAndFill", theBox.IDValue)
    End Function
    ''' <summary>
    ''' Refreshes only the active box; the other stored objects are not touched.
    ''' </summary>
    Public Sub RefreshMe()
        Exe_Sub("RefreshMe")
    End Sub
    ''' <summary>
    ''' Both inventory checks pass the Bu argument straight to the active box and return its Boolean
    ''' result.
    ''' </summary>
    Public Function Check_Bu_Box_Inv_Exist(Bu As Bu) As Boolean
        Return Exe_Func("Check_Bu_Box_Inv_Exist", Bu)
    End Function
    Public Function Check_Box_Inv_Empty(Bu As Bu) As Boolean
        Return Exe_Func("Check_Box_Inv_Empty", Bu)
    End Function
    ''' <summary>
    ''' Returns the DataTable built by the active box for the given Bu. Get_Out_Rework below does
    ''' the same.
    ''' </summary>
    Public Function Get_Iss_Open(Bu As Bu) As DataTable
        Return Exe_Func("Get_Iss_Open", Bu)
    End Function
    Public Function Get_Out_Rework(Bu As Bu) As DataTable
        Return Exe_Func("Get_Out_Rework", Bu)
    End Function
End Class
