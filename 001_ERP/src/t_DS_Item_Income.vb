''' <summary>Table: DS_Item_Income (t_DS_Item_Income)
''' An incoming delivery of one item (DII): who sends it (supplier or a unit of the group), how it
''' comes in (WSS_Case), its packing (IBS_*), and each step it goes through: logistics acceptance,
''' incoming inspection (Income_Check_*), NG review (Tech_NGReview_*), rework, and the warehouse
''' acceptance (Logis_Warehouse_Accept_*). DII_Status is the step it waits for.
''' </summary>
Public Partial Class t_DS_Item_Income
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants, one per database column, in the same order as mCols and
    ''' en_DS_Item_Income. The f_ properties pass them to GetValue, SetValue and NewDirtyCol. Other
    ''' code also uses them to name columns: the partial class's delete step finds the box lines by
    ''' c_DII_ID.
    ''' </summary>
    Public Const c_DII_ID As String = "DII_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Supplier_ID As String = "Supplier_ID"
    Public Const c_Supplier_Name As String = "Supplier_Name"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_SML_ID As String = "SML_ID"
    Public Const c_DSIM_ID As String = "DSIM_ID"
    Public Const c_WSS_Case As String = "WSS_Case"
    Public Const c_DII_Status As String = "DII_Status"
    Public Const c_DIS_ID As String = "DIS_ID"
    Public Const c_DII_Date As String = "DII_Date"
    Public Const c_DII_LotNo As String = "DII_LotNo"
    Public Const c_DII_Unit As String = "DII_Unit"
    Public Const c_DII_Qty As String = "DII_Qty"
    Public Const c_DII_SingleQty As String = "DII_SingleQty"
    Public Const c_DII_Package_Qty As String = "DII_Package_Qty"
    Public Const c_Discrete_Qty As String = "Discrete_Qty"
    Public Const c_DII_Remark As String = "DII_Remark"
    Public Const c_IBS_ID As String = "IBS_ID"
    Public Const c_IBS_N1 As String = "IBS_N1"
    Public Const c_IBS_N2 As String = "IBS_N2"
    Public Const c_IBS_N3 As String = "IBS_N3"
    Public Const c_IBS_Total_Qty As String = "IBS_Total_Qty"
    Public Const c_DII_Commited_BySupplier As String = "DII_Commited_BySupplier"
    Public Const c_DII_Commited_By_Who As String = "DII_Commited_By_Who"
    Public Const c_DII_Warehouse_Manager As String = "DII_Warehouse_Manager"
    Public Const c_DII_Logis_Accept As String = "DII_Logis_Accept"
    Public Const c_DII_Logis_Accept_By_Who As String = "DII_Logis_Accept_By_Who"
    Public Const c_DII_Logis_Accept_By_Who_Name As String = "DII_Logis_Accept_By_Who_Name"
    Public Const c_DII_Logis_Accept_Date As String = "DII_Logis_Accept_Date"
    Public Const c_DII_Logis_Accept_Time As String = "DII_Logis_Accept_Time"
    Public Const c_Income_Check_Man_HR_ID As String = "Income_Check_Man_HR_ID"
    Public Const c_Income_Check_Man_HR_Name As String = "Income_Check_Man_HR_Name"
    Public Const c_Income_Check_Report_Commited As String = "Income_Check_Report_Commited"
    Public Const c_Income_Check_Report_Commited_By_Who As String = "Income_Check_Report_Commited_By_Who"
    Public Const c_Income_Check_Report_Commited_By_Who_Name As String = "Income_Check_Report_Commited_By_Who_Name"
    Public Const c_Income_Check_Report_Commited_Time As String = "Income_Check_Report_Commited_Time"
    Public Const c_Income_Check_Report_Commited_Remark As String = "Income_Check_Report_Commited_Remark"
    Public Const c_Income_Check_Report_Done_Time As String = "Income_Check_Report_Done_Time"
    Public Const c_Income_Check_Report_Sample_Qty As String = "Income_Check_Report_Sample_Qty"
    Public Const c_Income_Check_Result_Good As String = "Income_Check_Result_Good"
    Public Const c_Income_Check_Result_Good_Description As String = "Income_Check_Result_Good_Description"
    Public Const c_Tech_NGReview_Need As String = "Tech_NGReview_Need"
    Public Const c_Tech_NGReview_Done As String = "Tech_NGReview_Done"
    Public Const c_Tech_NGReview_Done_By_Who As String = "Tech_NGReview_Done_By_Who"
    Public Const c_Tech_NGReview_Done_By_Who_Name As String = "Tech_NGReview_Done_By_Who_Name"
    Public Const c_Tech_NGReview_Done_Time As String = "Tech_NGReview_Done_Time"
    Public Const c_Tech_NGReview_Done_OP_Time As String = "Tech_NGReview_Done_OP_Time"
    Public Const c_Tech_NGReview_NG_Handle_Way As String = "Tech_NGReview_NG_Handle_Way"
    Public Const c_Tech_NGReview_NG_Handle_Way_Description As String = "Tech_NGReview_NG_Handle_Way_Description"
    Public Const c_Tech_NGReview_Remark As String = "Tech_NGReview_Remark"
    Public Const c_DII_Rework_Require As String = "DII_Rework_Require"
    Public Const c_DII_Reworked As String = "DII_Reworked"
    Public Const c_DII_Reworked_Done_Time As String = "DII_Reworked_Done_Time"
    Public Const c_Outer_Done As String = "Outer_Done"
    Public Const c_Outer_Done_Time As String = "Outer_Done_Time"
    Public Const c_Logis_Warehouse_Accept_Commited As String = "Logis_Warehouse_Accept_Commited"
    Public Const c_Logis_Warehouse_Accept_Commited_By_Who As String = "Logis_Warehouse_Accept_Commited_By_Who"
    Public Const c_Logis_Warehouse_Accept_Commited_By_Who_Name As String = "Logis_Warehouse_Accept_Commited_By_Who_Name"
    Public Const c_Logis_Warehouse_Accept_Commited_Time As String = "Logis_Warehouse_Accept_Commited_Time"
    Public Const c_Logis_Warehouse_Accept_Qty As String = "Logis_Warehouse_Accept_Qty"
    Public Const c_Logis_Warehouse_Accept_Remark As String = "Logis_Warehouse_Accept_Remark"
    Public Const c_Logis_Warehouse_Accept_Time As String = "Logis_Warehouse_Accept_Time"
    Public Const c_Logis_Warehouse_Accept_W_Man_HR_ID As String = "Logis_Warehouse_Accept_W_Man_HR_ID"
    Public Const c_Logis_Warehouse_Accept_W_Man_HR_Name As String = "Logis_Warehouse_Accept_W_Man_HR_Name"
    Public Const c_Logis_Warehouse_All_Sent As String = "Logis_Warehouse_All_Sent"
    Public Const c_Warehouse_Accounted As String = "Warehouse_Accounted"
    Public Const c_Deleted As String = "Deleted"
    Public Const c_Deleted_By_Who As String = "Deleted_By_Who"
    Public Const c_Deleted_Time As String = "Deleted_Time"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "DII_ID,Bu_ID,Company_ID,Supplier_ID,Supplier_Name,Item_ID,IV_ID,SML_ID,DSIM_ID,WSS_Case,DII_Status,DIS_ID,DII_Date,DII_LotNo,DII_Unit,DII_Qty,DII_SingleQty,DII_Package_Qty,Discrete_Qty,DII_Remark,IBS_ID,IBS_N1,IBS_N2,IBS_N3,IBS_Total_Qty,DII_Commited_BySupplier,DII_Commited_By_Who,DII_Warehouse_Manager,DII_Logis_Accept,DII_Logis_Accept_By_Who,DII_Logis_Accept_By_Who_Name,DII_Logis_Accept_Date,DII_Logis_Accept_Time,Income_Check_Man_HR_ID,Income_Check_Man_HR_Name,Income_Check_Report_Commited,Income_Check_Report_Commited_By_Who,Income_Check_Report_Commited_By_Who_Name,Income_Check_Report_Commited_Time,Income_Check_Report_Commited_Remark,Income_Check_Report_Done_Time,Income_Check_Report_Sample_Qty,Income_Check_Result_Good,Income_Check_Result_Good_Description,Tech_NGReview_Need,Tech_NGReview_Done,Tech_NGReview_Done_By_Who,Tech_NGReview_Done_By_Who_Name,Tech_NGReview_Done_Time,Tech_NGReview_Done_OP_Time,Tech_NGReview_NG_Handle_Way,Tech_NGReview_NG_Handle_Way_Description,Tech_NGReview_Remark,DII_Rework_Require,DII_Reworked,DII_Reworked_Done_Time,Outer_Done,Outer_Done_Time,Logis_Warehouse_Accept_Commited,Logis_Warehouse_Accept_Commited_By_Who,Logis_Warehouse_Accept_Commited_By_Who_Name,Logis_Warehouse_Accept_Commited_Time,Logis_Warehouse_Accept_Qty,Logis_Warehouse_Accept_Remark,Logis_Warehouse_Accept_Time,Logis_Warehouse_Accept_W_Man_HR_ID,Logis_Warehouse_Accept_W_Man_HR_Name,Logis_Warehouse_All_Sent,Warehouse_Accounted,Deleted,Deleted_By_Who,Deleted_Time"
    ''' <summary>
    ''' Returned by s_F_C. It holds exactly the same text as cl_Field, so s_F and s_F_C give one and
    ''' the same column list.
    ''' </summary>
    Public Const cl_Field_C As String = "DII_ID,Bu_ID,Company_ID,Supplier_ID,Supplier_Name,Item_ID,IV_ID,SML_ID,DSIM_ID,WSS_Case,DII_Status,DIS_ID,DII_Date,DII_LotNo,DII_Unit,DII_Qty,DII_SingleQty,DII_Package_Qty,Discrete_Qty,DII_Remark,IBS_ID,IBS_N1,IBS_N2,IBS_N3,IBS_Total_Qty,DII_Commited_BySupplier,DII_Commited_By_Who,DII_Warehouse_Manager,DII_Logis_Accept,DII_Logis_Accept_By_Who,DII_Logis_Accept_By_Who_Name,DII_Logis_Accept_Date,DII_Logis_Accept_Time,Income_Check_Man_HR_ID,Income_Check_Man_HR_Name,Income_Check_Report_Commited,Income_Check_Report_Commited_By_Who,Income_Check_Report_Commited_By_Who_Name,Income_Check_Report_Commited_Time,Income_Check_Report_Commited_Remark,Income_Check_Report_Done_Time,Income_Check_Report_Sample_Qty,Income_Check_Result_Good,Income_Check_Result_Good_Description,Tech_NGReview_Need,Tech_NGReview_Done,Tech_NGReview_Done_By_Who,Tech_NGReview_Done_By_Who_Name,Tech_NGReview_Done_Time,Tech_NGReview_Done_OP_Time,Tech_NGReview_NG_Handle_Way,Tech_NGReview_NG_Handle_Way_Description,Tech_NGReview_Remark,DII_Rework_Require,DII_Reworked,DII_Reworked_Done_Time,Outer_Done,Outer_Done_Time,Logis_Warehouse_Accept_Commited,Logis_Warehouse_Accept_Commited_By_Who,Logis_Warehouse_Accept_Commited_By_Who_Name,Logis_Warehouse_Accept_Commited_Time,Logis_Warehouse_Accept_Qty,Logis_Warehouse_Accept_Remark,Logis_Warehouse_Accept_Time,Logis_Warehouse_Accept_W_Man_HR_ID,Logis_Warehouse_Accept_W_Man_HR_Name,Logis_Warehouse_All_Sent,Warehouse_Accounted,Deleted,Deleted_By_Who,Deleted_Time"
    ''' <summary>
    ''' These lists are returned unchanged by the s_FSum, s_FDot2, s_FDot4 and s_FDot10 overrides
    ''' below and by their _C forms.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' Backing fields of Default_ConnectionString and Default_DataBase. Nothing in this class
    ''' assigns them a default, so they hold whatever a caller sets through the properties.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Per-instance copy of the table name that Table returns. The getter's fallback writes the
    ''' same text, so both paths give DS_Item_Income.
    ''' </summary>
    Dim mTable As String = "DS_Item_Income"

    ''' <summary>
    ''' IDCol returns this value. It equals c_DII_ID, so the key column is also the first entry of
    ''' mCols and the first enum member.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_DII_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_DS_Item_Income; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"dii_id", "bu_id", "company_id", "supplier_id", "supplier_name", "item_id", "iv_id", "sml_id", "dsim_id", "wss_case", "dii_status", "dis_id", "dii_date", "dii_lotno", "dii_unit", "dii_qty", "dii_singleqty", "dii_package_qty", "discrete_qty", "dii_remark", "ibs_id", "ibs_n1", "ibs_n2", "ibs_n3", "ibs_total_qty", "dii_commited_bysupplier", "dii_commited_by_who", "dii_warehouse_manager", "dii_logis_accept", "dii_logis_accept_by_who", "dii_logis_accept_by_who_name", "dii_logis_accept_date", "dii_logis_accept_time", "income_check_man_hr_id", "income_check_man_hr_name", "income_check_report_commited", "income_check_report_commited_by_who", "income_check_report_commited_by_who_name", "income_check_report_commited_time", "income_check_report_commited_remark", "income_check_report_done_time", "income_check_report_sample_qty", "income_check_result_good", "income_check_result_good_description", "tech_ngreview_need", "tech_ngreview_done", "tech_ngreview_done_by_who", "tech_ngreview_done_by_who_name", "tech_ngreview_done_time", "tech_ngreview_done_op_time", "tech_ngreview_ng_handle_way", "tech_ngreview_ng_handle_way_description", "tech_ngreview_remark", "dii_rework_require", "dii_reworked", "dii_reworked_done_time", "outer_done", "outer_done_time", "logis_warehouse_accept_commited", "logis_warehouse_accept_commited_by_who", "logis_warehouse_accept_commited_by_who_name", "logis_warehouse_accept_commited_time", "logis_warehouse_accept_qty", "logis_warehouse_accept_remark", "logis_warehouse_accept_time", "logis_warehouse_accept_w_man_hr_id", "logis_warehouse_accept_w_man_hr_name", "logis_warehouse_all_sent", "warehouse_accounted", "deleted", "deleted_by_who", "deleted_time"})

#Region "固定代码"
    ''' <summary>
    ''' Each override in this region only returns one of the constants above. To change a column
    ''' list, change the constant, not these getters.
    ''' </summary>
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

    ''' <summary>
    ''' Stored per instance. No value is set anywhere in this class, so it is empty until a caller
    ''' assigns it.
    ''' </summary>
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to DS_Item_Income.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "DS_Item_Income"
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
    ''' Returns the shared list object itself, so a caller that modifies it changes the column list
    ''' of every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Looks the name up by position, using the enum value as the list index. For example,
    ''' e_DII_Status is 10 and gives Cols(10) = "dii_status". The result is lower case, unlike the
    ''' c_ constants.
    ''' </summary>
    Public Function GetColName(index As en_DS_Item_Income)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Every f_ property reads through GetValue. When set, it calls SetValue and then NewDirtyCol
    ''' with the same column name. The setters only change this object; the methods in this class
    ''' save afterwards with Update_DirtyCols, Update or Insert.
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
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return MyBase.GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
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
    Public Property f_Supplier_Name() As String
        Get
            Return MyBase.GetValue(c_Supplier_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Supplier_Name, Value)
            NewDirtyCol(c_Supplier_Name)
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
    ''' Set from the manifest's IDValue when a delivery is registered. The list query joins
    ''' DS_Item_Income_Manifest on it to get the shipping note and the carrier hours.
    ''' </summary>
    Public Property f_DSIM_ID() As Long
        Get
            Return MyBase.GetValue(c_DSIM_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DSIM_ID, Value)
            NewDirtyCol(c_DSIM_ID)
        End Set
    End Property
    ''' <summary>
    ''' Raw integer of the way the goods came in. The WSS_Case property converts it, and the case
    ''' arrays and In_Title compare against that enum.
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
    ''' Raw integer of the status. The DII_Status property below converts it to and from
    ''' enDII_Status, and every status check in this class goes through that property.
    ''' </summary>
    Public Property f_DII_Status() As Integer
        Get
            Return MyBase.GetValue(c_DII_Status)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_DII_Status, Value)
            NewDirtyCol(c_DII_Status)
        End Set
    End Property
    Public Property f_DIS_ID() As Integer
        Get
            Return MyBase.GetValue(c_DIS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_DIS_ID, Value)
            NewDirtyCol(c_DIS_ID)
        End Set
    End Property
    ''' <summary>
    ''' Date the goods were sent. The period queries filter D.DII_Date, and the on-the-way expiry
    ''' list compares it with the database clock.
    ''' </summary>
    Public Property f_DII_Date() As Date
        Get
            Return MyBase.GetValue(c_DII_Date)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_DII_Date, Value)
            NewDirtyCol(c_DII_Date)
        End Set
    End Property
    ''' <summary>
    ''' Copied into the new Lot row as LotNo and into the ledger entry as AcLotNo when a box is put
    ''' away. Filter also searches it with Like.
    ''' </summary>
    Public Property f_DII_LotNo() As String
        Get
            Return MyBase.GetValue(c_DII_LotNo)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_DII_LotNo, Value)
            NewDirtyCol(c_DII_LotNo)
        End Set
    End Property
    Public Property f_DII_Unit() As String
        Get
            Return MyBase.GetValue(c_DII_Unit)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_DII_Unit, Value)
            NewDirtyCol(c_DII_Unit)
        End Set
    End Property
    Public Property f_DII_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_DII_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_DII_Qty, Value)
            NewDirtyCol(c_DII_Qty)
        End Set
    End Property
    ''' <summary>
    ''' Quantity per package. op_Insert_Supplier_Income_Box sets it to Ceiling(Qty / Package_Qty).
    ''' Get_Single_Package_Qty reads it and works out its own value when it is 0 or less.
    ''' </summary>
    Public Property f_DII_SingleQty() As Decimal
        Get
            Return MyBase.GetValue(c_DII_SingleQty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_DII_SingleQty, Value)
            NewDirtyCol(c_DII_SingleQty)
        End Set
    End Property
    ''' <summary>
    ''' Number of packages. Get_Box_Level_One_Max falls back on it when no box capacity is set, and
    ''' Get_Package_Info prints it when there is no box style.
    ''' </summary>
    Public Property f_DII_Package_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_DII_Package_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_DII_Package_Qty, Value)
            NewDirtyCol(c_DII_Package_Qty)
        End Set
    End Property
    Public Property f_Discrete_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Discrete_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Discrete_Qty, Value)
            NewDirtyCol(c_Discrete_Qty)
        End Set
    End Property
    Public Property f_DII_Remark() As String
        Get
            Return MyBase.GetValue(c_DII_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_DII_Remark, Value)
            NewDirtyCol(c_DII_Remark)
        End Set
    End Property
    Public Property f_IBS_ID() As Integer
        Get
            Return MyBase.GetValue(c_IBS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IBS_ID, Value)
            NewDirtyCol(c_IBS_ID)
        End Set
    End Property
    ''' <summary>
    ''' Level-two boxes per level-one box, multiplied in Get_Box_Level_Two_Max. IBS_N2 does the same
    ''' for level three in Get_Box_Level_Three_Max.
    ''' </summary>
    Public Property f_IBS_N1() As Decimal
        Get
            Return MyBase.GetValue(c_IBS_N1)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_IBS_N1, Value)
            NewDirtyCol(c_IBS_N1)
        End Set
    End Property
    Public Property f_IBS_N2() As Decimal
        Get
            Return MyBase.GetValue(c_IBS_N2)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_IBS_N2, Value)
            NewDirtyCol(c_IBS_N2)
        End Set
    End Property
    Public Property f_IBS_N3() As Decimal
        Get
            Return MyBase.GetValue(c_IBS_N3)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_IBS_N3, Value)
            NewDirtyCol(c_IBS_N3)
        End Set
    End Property
    ''' <summary>
    ''' Quantity that one level-one box holds. Get_Box_Level_One_Max divides DII_Qty by it, and uses
    ''' DII_Package_Qty instead when it is 0 or less.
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
    ''' <summary>
    ''' Set when the supplier has sent the delivery. The on-the-way lists and the supplier role's
    ''' query in For_Role require it to be 1.
    ''' </summary>
    Public Property f_DII_Commited_BySupplier() As Boolean
        Get
            Return MyBase.GetValue(c_DII_Commited_BySupplier)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_DII_Commited_BySupplier, Value)
            NewDirtyCol(c_DII_Commited_BySupplier)
        End Set
    End Property
    ''' <summary>
    ''' Joined to HR to fill the 录入 column of the list. It is also used as the recorded person of a
    ''' put-away that has no run.
    ''' </summary>
    Public Property f_DII_Commited_By_Who() As Integer
        Get
            Return MyBase.GetValue(c_DII_Commited_By_Who)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_DII_Commited_By_Who, Value)
            NewDirtyCol(c_DII_Commited_By_Who)
        End Set
    End Property
    Public Property f_DII_Warehouse_Manager() As Integer
        Get
            Return MyBase.GetValue(c_DII_Warehouse_Manager)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_DII_Warehouse_Manager, Value)
            NewDirtyCol(c_DII_Warehouse_Manager)
        End Set
    End Property
    ''' <summary>
    ''' Set by Commit_To_Check, together with the name, date and time below.
    ''' Get_Commit_To_Check_Info shows 未交检 while it is False, and the on-the-way lists require it to
    ''' be 0.
    ''' </summary>
    Public Property f_DII_Logis_Accept() As Boolean
        Get
            Return MyBase.GetValue(c_DII_Logis_Accept)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_DII_Logis_Accept, Value)
            NewDirtyCol(c_DII_Logis_Accept)
        End Set
    End Property
    Public Property f_DII_Logis_Accept_By_Who() As Integer
        Get
            Return MyBase.GetValue(c_DII_Logis_Accept_By_Who)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_DII_Logis_Accept_By_Who, Value)
            NewDirtyCol(c_DII_Logis_Accept_By_Who)
        End Set
    End Property
    Public Property f_DII_Logis_Accept_By_Who_Name() As String
        Get
            Return MyBase.GetValue(c_DII_Logis_Accept_By_Who_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_DII_Logis_Accept_By_Who_Name, Value)
            NewDirtyCol(c_DII_Logis_Accept_By_Who_Name)
        End Set
    End Property
    ''' <summary>
    ''' Holds only the date part, because Commit_To_Check stores N.Date. The receiving-date period
    ''' query compares against it; the full moment is kept in DII_Logis_Accept_Time.
    ''' </summary>
    Public Property f_DII_Logis_Accept_Date() As Date
        Get
            Return MyBase.GetValue(c_DII_Logis_Accept_Date)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_DII_Logis_Accept_Date, Value)
            NewDirtyCol(c_DII_Logis_Accept_Date)
        End Set
    End Property
    Public Property f_DII_Logis_Accept_Time() As Date
        Get
            Return MyBase.GetValue(c_DII_Logis_Accept_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_DII_Logis_Accept_Time, Value)
            NewDirtyCol(c_DII_Logis_Accept_Time)
        End Set
    End Property
    Public Property f_Income_Check_Man_HR_ID() As Integer
        Get
            Return MyBase.GetValue(c_Income_Check_Man_HR_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Income_Check_Man_HR_ID, Value)
            NewDirtyCol(c_Income_Check_Man_HR_ID)
        End Set
    End Property
    Public Property f_Income_Check_Man_HR_Name() As String
        Get
            Return MyBase.GetValue(c_Income_Check_Man_HR_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Income_Check_Man_HR_Name, Value)
            NewDirtyCol(c_Income_Check_Man_HR_Name)
        End Set
    End Property
    ''' <summary>
    ''' Must already be True when the verdict setters run. Step_After_Check exits while it is False,
    ''' so a verdict set before the report is committed moves nothing.
    ''' </summary>
    Public Property f_Income_Check_Report_Commited() As Boolean
        Get
            Return MyBase.GetValue(c_Income_Check_Report_Commited)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Income_Check_Report_Commited, Value)
            NewDirtyCol(c_Income_Check_Report_Commited)
        End Set
    End Property
    Public Property f_Income_Check_Report_Commited_By_Who() As Integer
        Get
            Return MyBase.GetValue(c_Income_Check_Report_Commited_By_Who)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Income_Check_Report_Commited_By_Who, Value)
            NewDirtyCol(c_Income_Check_Report_Commited_By_Who)
        End Set
    End Property
    Public Property f_Income_Check_Report_Commited_By_Who_Name() As String
        Get
            Return MyBase.GetValue(c_Income_Check_Report_Commited_By_Who_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Income_Check_Report_Commited_By_Who_Name, Value)
            NewDirtyCol(c_Income_Check_Report_Commited_By_Who_Name)
        End Set
    End Property
    ''' <summary>
    ''' Read by dtGetProcessingDII_IQC_Done, which keeps only the last three months of it.
    ''' </summary>
    Public Property f_Income_Check_Report_Commited_Time() As Date
        Get
            Return MyBase.GetValue(c_Income_Check_Report_Commited_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Income_Check_Report_Commited_Time, Value)
            NewDirtyCol(c_Income_Check_Report_Commited_Time)
        End Set
    End Property
    Public Property f_Income_Check_Report_Commited_Remark() As String
        Get
            Return MyBase.GetValue(c_Income_Check_Report_Commited_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Income_Check_Report_Commited_Remark, Value)
            NewDirtyCol(c_Income_Check_Report_Commited_Remark)
        End Set
    End Property
    Public Property f_Income_Check_Report_Done_Time() As Date
        Get
            Return MyBase.GetValue(c_Income_Check_Report_Done_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Income_Check_Report_Done_Time, Value)
            NewDirtyCol(c_Income_Check_Report_Done_Time)
        End Set
    End Property
    Public Property f_Income_Check_Report_Sample_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Income_Check_Report_Sample_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Income_Check_Report_Sample_Qty, Value)
            NewDirtyCol(c_Income_Check_Report_Sample_Qty)
        End Set
    End Property
    Public Property f_Income_Check_Result_Good() As Boolean
        Get
            Return MyBase.GetValue(c_Income_Check_Result_Good)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Income_Check_Result_Good, Value)
            NewDirtyCol(c_Income_Check_Result_Good)
            ' Recomputes the step after every assignment, even one that repeats the old value.
            ' Order of the two verdict setters: setting this True first moves a 待检验 delivery to
            ' 待入库. Setting f_Tech_NGReview_Need True afterwards still moves it to enReview_Need,
            ' because 待入库 is among the states Step_After_Check accepts.
            Step_After_Check()
        End Set
    End Property
    Public Property f_Income_Check_Result_Good_Description() As String
        Get
            Return MyBase.GetValue(c_Income_Check_Result_Good_Description)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Income_Check_Result_Good_Description, Value)
            NewDirtyCol(c_Income_Check_Result_Good_Description)
        End Set
    End Property
    Public Property f_Tech_NGReview_Need() As Boolean
        Get
            Return MyBase.GetValue(c_Tech_NGReview_Need)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Tech_NGReview_Need, Value)
            NewDirtyCol(c_Tech_NGReview_Need)
            ' Runs after the value is stored, so Step_After_Check sees it. True here overrides a
            ' pass recorded earlier, as long as nothing of the delivery is in stock yet.
            Step_After_Check()
        End Set
    End Property
    ''' <summary>
    ''' Once True, Step_After_Check exits at its first test. Later changes to the inspection verdict
    ''' then no longer move the status.
    ''' </summary>
    Public Property f_Tech_NGReview_Done() As Boolean
        Get
            Return MyBase.GetValue(c_Tech_NGReview_Done)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Tech_NGReview_Done, Value)
            NewDirtyCol(c_Tech_NGReview_Done)
        End Set
    End Property
    Public Property f_Tech_NGReview_Done_By_Who() As Integer
        Get
            Return MyBase.GetValue(c_Tech_NGReview_Done_By_Who)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Tech_NGReview_Done_By_Who, Value)
            NewDirtyCol(c_Tech_NGReview_Done_By_Who)
        End Set
    End Property
    Public Property f_Tech_NGReview_Done_By_Who_Name() As String
        Get
            Return MyBase.GetValue(c_Tech_NGReview_Done_By_Who_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Tech_NGReview_Done_By_Who_Name, Value)
            NewDirtyCol(c_Tech_NGReview_Done_By_Who_Name)
        End Set
    End Property
    ''' <summary>
    ''' Read by dtGetProcessingDII_Review_Done for its three-month window.
    ''' </summary>
    Public Property f_Tech_NGReview_Done_Time() As Date
        Get
            Return MyBase.GetValue(c_Tech_NGReview_Done_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Tech_NGReview_Done_Time, Value)
            NewDirtyCol(c_Tech_NGReview_Done_Time)
        End Set
    End Property
    Public Property f_Tech_NGReview_Done_OP_Time() As Date
        Get
            Return MyBase.GetValue(c_Tech_NGReview_Done_OP_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Tech_NGReview_Done_OP_Time, Value)
            NewDirtyCol(c_Tech_NGReview_Done_OP_Time)
        End Set
    End Property
    Public Property f_Tech_NGReview_NG_Handle_Way() As Integer
        Get
            Return MyBase.GetValue(c_Tech_NGReview_NG_Handle_Way)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Tech_NGReview_NG_Handle_Way, Value)
            NewDirtyCol(c_Tech_NGReview_NG_Handle_Way)
            ' Runs after the new value is stored, so the Select Case in Step_After_Review sees it.
            ' A value matching none of its cases leaves the status unchanged.
            Step_After_Review()
        End Set
    End Property
    Public Property f_Tech_NGReview_NG_Handle_Way_Description() As String
        Get
            Return MyBase.GetValue(c_Tech_NGReview_NG_Handle_Way_Description)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Tech_NGReview_NG_Handle_Way_Description, Value)
            NewDirtyCol(c_Tech_NGReview_NG_Handle_Way_Description)
        End Set
    End Property
    Public Property f_Tech_NGReview_Remark() As String
        Get
            Return MyBase.GetValue(c_Tech_NGReview_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Tech_NGReview_Remark, Value)
            NewDirtyCol(c_Tech_NGReview_Remark)
        End Set
    End Property
    Public Property f_DII_Rework_Require() As Boolean
        Get
            Return MyBase.GetValue(c_DII_Rework_Require)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_DII_Rework_Require, Value)
            NewDirtyCol(c_DII_Rework_Require)
        End Set
    End Property
    ''' <summary>
    ''' Once True, Step_After_Review exits at its first test, so a new NG decision no longer changes
    ''' the status.
    ''' </summary>
    Public Property f_DII_Reworked() As Boolean
        Get
            Return MyBase.GetValue(c_DII_Reworked)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_DII_Reworked, Value)
            NewDirtyCol(c_DII_Reworked)
        End Set
    End Property
    ''' <summary>
    ''' Read by dtGetProcessingDII_Rework_Done for its three-month window.
    ''' </summary>
    Public Property f_DII_Reworked_Done_Time() As Date
        Get
            Return MyBase.GetValue(c_DII_Reworked_Done_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_DII_Reworked_Done_Time, Value)
            NewDirtyCol(c_DII_Reworked_Done_Time)
        End Set
    End Property
    Public Property f_Outer_Done() As Boolean
        Get
            Return MyBase.GetValue(c_Outer_Done)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Outer_Done, Value)
            NewDirtyCol(c_Outer_Done)
        End Set
    End Property
    ''' <summary>
    ''' Read by dtGetProcessingDII_Outer_Done for its three-month window.
    ''' </summary>
    Public Property f_Outer_Done_Time() As Date
        Get
            Return MyBase.GetValue(c_Outer_Done_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Outer_Done_Time, Value)
            NewDirtyCol(c_Outer_Done_Time)
        End Set
    End Property
    ''' <summary>
    ''' Send_To_Warehouse sets it on the first box put in stock. From then on Before_Stock returns
    ''' False, so neither the verdict setters nor the review setter can change the status.
    ''' </summary>
    Public Property f_Logis_Warehouse_Accept_Commited() As Boolean
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_Commited)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Logis_Warehouse_Accept_Commited, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_Commited)
        End Set
    End Property
    Public Property f_Logis_Warehouse_Accept_Commited_By_Who() As Integer
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_Commited_By_Who)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Logis_Warehouse_Accept_Commited_By_Who, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_Commited_By_Who)
        End Set
    End Property
    Public Property f_Logis_Warehouse_Accept_Commited_By_Who_Name() As String
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_Commited_By_Who_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Logis_Warehouse_Accept_Commited_By_Who_Name, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_Commited_By_Who_Name)
        End Set
    End Property
    Public Property f_Logis_Warehouse_Accept_Commited_Time() As Date
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_Commited_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Logis_Warehouse_Accept_Commited_Time, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_Commited_Time)
        End Set
    End Property
    ''' <summary>
    ''' Running total of the box quantities put in stock. Send_To_Warehouse adds each scanned box's
    ''' Box_Qty to the stored value.
    ''' </summary>
    Public Property f_Logis_Warehouse_Accept_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Logis_Warehouse_Accept_Qty, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_Qty)
        End Set
    End Property
    Public Property f_Logis_Warehouse_Accept_Remark() As String
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Logis_Warehouse_Accept_Remark, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_Remark)
        End Set
    End Property
    Public Property f_Logis_Warehouse_Accept_Time() As Date
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Logis_Warehouse_Accept_Time, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_Time)
        End Set
    End Property
    Public Property f_Logis_Warehouse_Accept_W_Man_HR_ID() As Integer
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_W_Man_HR_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Logis_Warehouse_Accept_W_Man_HR_ID, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_W_Man_HR_ID)
        End Set
    End Property
    Public Property f_Logis_Warehouse_Accept_W_Man_HR_Name() As String
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_Accept_W_Man_HR_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Logis_Warehouse_Accept_W_Man_HR_Name, Value)
            NewDirtyCol(c_Logis_Warehouse_Accept_W_Man_HR_Name)
        End Set
    End Property
    ''' <summary>
    ''' Set once the last box line of the delivery is in stock. ToWarehouse and the in-process lists
    ''' keep only deliveries where it is 0.
    ''' </summary>
    Public Property f_Logis_Warehouse_All_Sent() As Boolean
        Get
            Return MyBase.GetValue(c_Logis_Warehouse_All_Sent)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Logis_Warehouse_All_Sent, Value)
            NewDirtyCol(c_Logis_Warehouse_All_Sent)
        End Set
    End Property
    ''' <summary>
    ''' Shown as 记账 in the delivery list. No method in this class sets it.
    ''' </summary>
    Public Property f_Warehouse_Accounted() As Boolean
        Get
            Return MyBase.GetValue(c_Warehouse_Accounted)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Warehouse_Accounted, Value)
            NewDirtyCol(c_Warehouse_Accounted)
        End Set
    End Property
    ''' <summary>
    ''' Soft delete. Fill_Delete_Info sets it, and every DII_Query list adds IsNull(D.Deleted,0)=0,
    ''' so a deleted delivery drops out of those lists while dtGetDII still shows it.
    ''' </summary>
    Public Property f_Deleted() As Boolean
        Get
            Return MyBase.GetValue(c_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Deleted, Value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property
    ''' <summary>
    ''' Filled with the signed-in user's HR_ID by Fill_Delete_Info.
    ''' </summary>
    Public Property f_Deleted_By_Who() As Integer
        Get
            Return MyBase.GetValue(c_Deleted_By_Who)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Deleted_By_Who, Value)
            NewDirtyCol(c_Deleted_By_Who)
        End Set
    End Property
    Public Property f_Deleted_Time() As Date
        Get
            Return MyBase.GetValue(c_Deleted_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Deleted_Time, Value)
            NewDirtyCol(c_Deleted_Time)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Empty record for a new delivery, as op_Insert_Supplier_Income_Box builds before filling its
    ''' fields and calling Insert.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Loading constructors. A record that is not found gives IDValue of 0 or less, which the
    ''' methods here test before using it, for example Send_To_Warehouse and
    ''' op_Commit_To_Change_Next_ToDo.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' The methods in this class use this form for a record they change inside a transaction,
    ''' passing that transaction's Op, as DM in Send_To_Warehouse does.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(T As SqlClient.SqlTransaction, ID As Long)
        MyBase.New(T, ID)
    End Sub
#End Region

#Region "关联对象"
    Private _objItem_ID As t_Item
    ''' <summary>
    ''' 对象:t_Item;外键:f_Item_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objItem_ID As t_Item
        Get
            ' The loaded object is cached. If f_Item_ID changes later, the old object stays until
            ' the property is set to Nothing. With an ID of 0 or less the getter returns Nothing
            ' without loading anything.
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
            ' Same caching as objItem_ID: set by the first read with a positive f_IV_ID and kept
            ' from then on.
            If _objIV_ID Is Nothing AndAlso f_IV_ID > 0 Then
                _objIV_ID = New t_Item_Version(MyBase.Op, f_IV_ID)
            End If
            Return _objIV_ID
        End Get
        Set(value As t_Item_Version)
            _objIV_ID = value
        End Set
    End Property
    Private _objBu_ID As t_Bu
    ''' <summary>
    ''' 对象:t_Bu;外键:f_Bu_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objBu_ID As t_Bu
        Get
            If _objBu_ID Is Nothing AndAlso f_Bu_ID > 0 Then
                _objBu_ID = New t_Bu(MyBase.Op, f_Bu_ID)
            End If
            Return _objBu_ID
        End Get
        Set(value As t_Bu)
            _objBu_ID = value
        End Set
    End Property
    Private _objCompany_ID As t_Company
    ''' <summary>
    ''' 对象:t_Company;外键:f_Company_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public Property objCompany_ID As t_Company
        Get
            ' Get_Com_Bu_Info reads this property and objBu_ID. A Company_ID of 0 or less leaves
            ' it Nothing, and the company part of the label is then empty.
            If _objCompany_ID Is Nothing AndAlso f_Company_ID > 0 Then
                _objCompany_ID = New t_Company(MyBase.Op, f_Company_ID)
            End If
            Return _objCompany_ID
        End Get
        Set(value As t_Company)
            _objCompany_ID = value
        End Set
    End Property
#End Region

#Region "Status"
    ''' <summary>The delivery's processing status (column DII_Status).</summary>
    Public Property DII_Status As t_DS_Item_Income_Status.enDII_Status
        Get
            ' CType accepts any integer. A stored number with no enDII_Status member still comes
            ' back; it simply matches none of the named states in the checks below.
            Return CType(f_DII_Status, t_DS_Item_Income_Status.enDII_Status)
        End Get
        Set(value As t_DS_Item_Income_Status.enDII_Status)
            ' Writes through f_DII_Status, so the change is recorded with NewDirtyCol just like a
            ' direct column assignment.
            f_DII_Status = CInt(value)
        End Set
    End Property
    ''' <summary>How the goods came in (column WSS_Case).</summary>
    Public Property WSS_Case As t_DS_Item_Income_Case.enWSS_Case
        Get
            Return CType(f_WSS_Case, t_DS_Item_Income_Case.enWSS_Case)
        End Get
        Set(value As t_DS_Item_Income_Case.enWSS_Case)
            f_WSS_Case = CInt(value)
        End Set
    End Property
#End Region

#Region "Packages"
    ''' <summary>Number of outermost (level one) boxes: the quantity over the quantity of one such box.</summary>
    Public Function Get_Box_Level_One_Max() As Integer
        ' With no capacity per level-one box, the package count stands in for the number of outer
        ' boxes.
        If f_IBS_Total_Qty <= 0 Then Return CInt(f_DII_Package_Qty)
        ' Ceiling counts a part-filled box as a whole one. Example: DII_Qty 250 with IBS_Total_Qty
        ' 100 gives Ceiling(2.5) = 3 level-one boxes. CInt throws OverflowException for a result
        ' beyond the Integer range.
        Return CInt(Math.Ceiling(f_DII_Qty / f_IBS_Total_Qty))
    End Function
    ''' <summary>Number of level two boxes: IBS_N1 of them in each level one box.</summary>
    Public Function Get_Box_Level_Two_Max() As Integer
        ' Example: 3 level-one boxes with IBS_N1 = 4 give 12. A fractional IBS_N1 is rounded by
        ' CInt after the multiplication using banker's rounding, so 3 * 2.5 = 7.5 gives 8.
        Return CInt(Get_Box_Level_One_Max() * f_IBS_N1)
    End Function
    ''' <summary>Number of level three boxes: IBS_N2 of them in each level two box.</summary>
    Public Function Get_Box_Level_Three_Max() As Integer
        ' Builds on Get_Box_Level_Two_Max, so each call recomputes the levels above it. IBS_N2 = 0
        ' gives 0 level-three boxes.
        Return CInt(Get_Box_Level_Two_Max() * f_IBS_N2)
    End Function
    ''' <summary>Number of boxes at level 1, 2 or 3.</summary>
    Public Function Get_Box_Level_Max(Level As Integer) As Integer
        Select Case Level
            Case 1
                Return Get_Box_Level_One_Max()
            Case 2
                Return Get_Box_Level_Two_Max()
            Case 3
                Return Get_Box_Level_Three_Max()
        End Select
        ' Any other level, including 0 and negative numbers, gives 0.
        Return 0
    End Function
    ''' <summary>
    ''' Quantity in package Index (1 to DII_Package_Qty): DII_SingleQty each, the last package
    ''' taking what is left of DII_Qty.
    ''' </summary>
    Public Function Get_Single_Package_Qty(Index As Integer) As Decimal
        ' With no package count, one package holds the whole quantity, whatever Index is.
        If f_DII_Package_Qty <= 0 Then Return f_DII_Qty
        Dim One As Decimal = f_DII_SingleQty
        ' Without a stored per-package quantity, it is worked out the way
        ' op_Insert_Supplier_Income_Box does it: rounded up.
        If One <= 0 Then One = Math.Ceiling(f_DII_Qty / f_DII_Package_Qty)
        ' Packages before the last get One each, or less once the quantity runs out. Example:
        ' DII_Qty 25, 3 packages, DII_SingleQty 0 gives One = Ceiling(25 / 3) = 9. Index 1 gives
        ' Min(9, 25) = 9, and Index 2 gives Min(9, 16) = 9.
        If Index < f_DII_Package_Qty Then Return Math.Min(One, Math.Max(f_DII_Qty - One * (Index - 1), 0))
        ' The last package, and any Index at or beyond the package count, takes the rest: 25 - 9 *
        ' 2 = 7 in the example. Max keeps the result at 0 when One * (count - 1) exceeds the
        ' quantity.
        Return Math.Max(f_DII_Qty - One * (f_DII_Package_Qty - 1), 0)
    End Function
    ''' <summary>
    ''' The packing of the delivery in words, one level per part, e.g. "箱 x2 / 盒 x10 / 袋 x40".
    ''' </summary>
    Public Function Get_Package_Info(IBS As t_Item_Box_Style) As String
        ' With no box style, or a style with no layers, the text is just the package count
        ' formatted by DC.FormatDot4 and followed by 包.
        If IBS Is Nothing OrElse IBS.f_IBS_Layer <= 0 Then Return DC.FormatDot4(f_DII_Package_Qty) & " 包"
        Dim Parts As New List(Of String)
        ' Each part is the layer's name plus the count from the matching Get_Box_Level_*_Max. A
        ' two-layer style therefore gives two parts joined by " / ".
        Parts.Add(IBS.f_Layer1 & " x" & Get_Box_Level_One_Max())
        If IBS.f_IBS_Layer >= 2 Then Parts.Add(IBS.f_Layer2 & " x" & Get_Box_Level_Two_Max())
        If IBS.f_IBS_Layer >= 3 Then Parts.Add(IBS.f_Layer3 & " x" & Get_Box_Level_Three_Max())
        Return String.Join(" / ", Parts)
    End Function
    ''' <summary>Company and business unit the goods go to, for labels: "company-unit".</summary>
    Public Function Get_Com_Bu_Info() As String
        ' The company name is read by column name through GetValue. DC.NotNull turns a missing
        ' name into text so the concatenation below still works.
        Dim C As String = If(objCompany_ID Is Nothing, "", DC.NotNull(objCompany_ID.GetValue("Company_Chinese_Name")))
        Dim U As String = If(objBu_ID Is Nothing, "", DC.NotNull(objBu_ID.f_Bu_Name))
        ' Without a company name only the unit name is returned. A company without a unit name
        ' gives the company followed by a dash with nothing after it.
        If C = "" Then Return U
        Return C & "-" & U
    End Function
    ''' <summary>Where the goods go, as shown to the logistics staff.</summary>
    Public Function Destination() As String
        ' Returns exactly the same text as Get_Com_Bu_Info, so the two can be used
        ' interchangeably.
        Return Get_Com_Bu_Info()
    End Function
#End Region

#Region "Inspection"
    ''' <summary>The inspection result from the pass / fail choice (pass wins; neither is not good).</summary>
    Public Function Get_Check_Result_Good(Pass As Boolean, Fail As Boolean) As Boolean
        ' Both boxes ticked counts as not good, because Fail overrides Pass.
        Return Pass AndAlso Not Fail
    End Function
    Public Function Get_Check_Result_Good_Description(Pass As Boolean, Fail As Boolean) As String
        ' Follows the same rule as Get_Check_Result_Good, so the text and the Boolean agree: both
        ' ticked gives 不合格, neither gives 未判定.
        If Pass AndAlso Not Fail Then Return "合格"
        If Fail Then Return "不合格"
        Return "未判定"
    End Function
    ''' <summary>
    ''' How rejected goods are handled, from the four choices: 1 accept as is, 2 rework,
    ''' 3 return to the supplier, 4 scrap; 0 when none is chosen.
    ''' </summary>
    Public Function Get_NG_Handle_Way(Accept As Boolean, Rework As Boolean, ReturnBack As Boolean, Scrap As Boolean) As Integer
        ' The choices are tested in this order, so when several are ticked the first one wins. For
        ' example, Rework and Scrap together give 2.
        If Accept Then Return 1
        If Rework Then Return 2
        If ReturnBack Then Return 3
        If Scrap Then Return 4
        Return 0
    End Function
    Public Function Get_NG_Handle_Way_Description(Accept As Boolean, Rework As Boolean, ReturnBack As Boolean, Scrap As Boolean) As String
        ' Reuses Get_NG_Handle_Way, so the description follows the same precedence. A result of 0
        ' gives an empty text.
        Select Case Get_NG_Handle_Way(Accept, Rework, ReturnBack, Scrap)
            Case 1
                Return "让步接收"
            Case 2
                Return "返工"
            Case 3
                Return "退货"
            Case 4
                Return "报废"
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Moves an inspected delivery on as its verdict is recorded (frmII_IQC sets f_Income_Check_Result_Good
    ''' and f_Tech_NGReview_Need): a failed one waits for the NG review (enReview_Need), a passed one to be
    ''' put in stock (待入库). Only a delivery still between inspection and stock moves, and only before its
    ''' NG review; with no verdict (neither pass nor fail) it stays where it is.
    ''' </summary>
    Private Sub Step_After_Check()
        ' Leaves the status alone before the report is committed and after the NG review is done.
        ' A review decision is thus never overwritten by a later change to the inspection fields.
        If Not f_Income_Check_Report_Commited OrElse f_Tech_NGReview_Done Then Exit Sub
        ' Only a delivery in 待检验, enReview_Need or 待入库, with nothing put in stock yet, can move.
        ' This lets the inspector change a verdict back and forth before the put-away starts.
        If Not Before_Stock(t_DS_Item_Income_Status.enDII_Status.待检验, t_DS_Item_Income_Status.enDII_Status.enReview_Need, t_DS_Item_Income_Status.enDII_Status.待入库) Then Exit Sub
        ' A need for review wins over a pass, so a delivery with both set goes to enReview_Need.
        If f_Tech_NGReview_Need Then
            DII_Status = t_DS_Item_Income_Status.enDII_Status.enReview_Need
        ElseIf f_Income_Check_Result_Good Then
            DII_Status = t_DS_Item_Income_Status.enDII_Status.待入库
        End If
    End Sub
    ''' <summary>
    ''' Moves a reviewed delivery on as the NG review's decision is recorded (frmII_NG_Review sets
    ''' f_Tech_NGReview_NG_Handle_Way): accepted as is it waits to be put in stock (待入库), to rework it waits
    ''' for the rework (DII_Rework); returned or scrapped it goes to neither and stays at the review step.
    ''' A later decision on the same delivery replaces the earlier one while nothing of it is in stock or reworked.
    ''' </summary>
    Private Sub Step_After_Review()
        ' Without a review requirement the decision has no effect on the status. Once rework is
        ' recorded, the status no longer follows it either.
        If Not f_Tech_NGReview_Need OrElse f_DII_Reworked Then Exit Sub
        ' The allowed starting points are the review step and the two states a decision can lead
        ' to. That is what lets a later decision replace an earlier one.
        If Not Before_Stock(t_DS_Item_Income_Status.enDII_Status.enReview_Need, t_DS_Item_Income_Status.enDII_Status.DII_Rework, t_DS_Item_Income_Status.enDII_Status.待入库) Then Exit Sub
        ' Compared with the NG_Handle values of t_DS_Sample_Item_Income. A value matching none of
        ' the cases, such as 0, leaves the status unchanged.
        Select Case f_Tech_NGReview_NG_Handle_Way
            Case t_DS_Sample_Item_Income.NG_Handle.NG_Accept
                DII_Status = t_DS_Item_Income_Status.enDII_Status.待入库
            Case t_DS_Sample_Item_Income.NG_Handle.Rework
                DII_Status = t_DS_Item_Income_Status.enDII_Status.DII_Rework
            Case t_DS_Sample_Item_Income.NG_Handle.[Return], t_DS_Sample_Item_Income.NG_Handle.Scrap
                DII_Status = t_DS_Item_Income_Status.enDII_Status.enReview_Need
        End Select
    End Sub
    ''' <summary>The delivery is in one of the steps St and nothing of it is in stock yet.</summary>
    Private Function Before_Stock(ParamArray St() As t_DS_Item_Income_Status.enDII_Status) As Boolean
        ' Array.IndexOf returns -1 when the current status is not in St, so an empty St always
        ' gives False.
        Return Not f_Logis_Warehouse_Accept_Commited AndAlso Array.IndexOf(St, DII_Status) >= 0
    End Function
    ''' <summary>Who accepted the delivery for inspection and when, as one line.</summary>
    Public Function Get_Commit_To_Check_Info() As String
        If Not f_DII_Logis_Accept Then Return "未交检"
        ' The time uses the 24-hour clock, so a quarter past two in the afternoon shows as 14:15.
        ' A missing name gives an empty text before the space.
        Return DC.NotNull(f_DII_Logis_Accept_By_Who_Name) & " " & Format(f_DII_Logis_Accept_Time, "yyyy-MM-dd HH:mm")
    End Function
#End Region

#Region "Box stock"
    ''' <summary>
    ''' The unit's box definition whose basic box table is Table_Basic (the table a box stock
    ''' record was read from); Nothing when no unit has it.
    ''' </summary>
    Private Shared Function Definition_Of(Table_Basic As String) As t_Bu_Part_Box_Definition
        ' A box stock record only knows its own table name. The unit's definition is found by
        ' matching that name against the definition's basic-box-table column.
        Return Definition_By(t_Bu_Part_Box_Definition.c_Bu_Part_Box_Basic, Table_Basic)
    End Function
    Private Shared Function Definition_By(Col As String, Table As String) As t_Bu_Part_Box_Definition
        ' Loads the definition whose column Col holds Table. A definition whose f_Bu_ID is 0 or
        ' less is treated as not found.
        Dim D As New t_Bu_Part_Box_Definition(Col, New Object() {Table})
        If D.f_Bu_ID <= 0 Then Return Nothing
        Return D
    End Function

    ''' <summary>
    ''' Whether the package's stock record agrees with its movements: the left quantity equals the
    ''' sum of Ac_IO times Qty of the package's rows in the unit's basic box IO table.
    ''' </summary>
    Public Shared Function Check_Box_Storage_Info_Oneness(B As t_Bu_Part_Box_Basic) As Boolean
        ' A record that is not loaded, or one with no matching definition, counts as disagreeing
        ' (False); neither case raises an error.
        If B Is Nothing OrElse B.IDValue <= 0 Then Return False
        Dim D As t_Bu_Part_Box_Definition = Definition_Of(B.Table)
        If D Is Nothing Then Return False
        ' Compares the stored left quantity exactly with the sum of the signed movements. Example:
        ' +100 in and -30 out sum to 70, so a Left_Qty of 70 agrees and 69 does not.
        Return Movements(D.f_Bu_Part_Box_Basic_IO, "SMLI_ID", B.f_SMLI_ID) = B.f_Left_Qty
    End Function
    ''' <summary>The same for a middle box (its rows in the unit's middle box IO table).</summary>
    Public Shared Function Check_Box_Storage_Info_Oneness(B As t_Bu_Part_Box_Middle) As Boolean
        If B Is Nothing OrElse B.IDValue <= 0 Then Return False
        Dim D As t_Bu_Part_Box_Definition = Definition_By(t_Bu_Part_Box_Definition.c_Bu_Part_Box_Middle, B.Table)
        If D Is Nothing Then Return False
        ' Middle boxes are matched through the definition's middle-box-table column and summed
        ' over their SMM_ID rows.
        Return Movements(D.f_Bu_Part_Box_Middle_IO, "SMM_ID", B.f_SMM_ID) = B.f_Left_Qty
    End Function
    ''' <summary>The same for a top box (its rows in the unit's top box IO table).</summary>
    Public Shared Function Check_Box_Storage_Info_Oneness(B As t_Bu_Part_Box_Top) As Boolean
        If B Is Nothing OrElse B.IDValue <= 0 Then Return False
        Dim D As t_Bu_Part_Box_Definition = Definition_By(t_Bu_Part_Box_Definition.c_Bu_Part_Box_Top, B.Table)
        If D Is Nothing Then Return False
        ' Top boxes are matched through the definition's top-box-table column and summed over
        ' their SMT_ID rows.
        Return Movements(D.f_Bu_Part_Box_Top_IO, "SMT_ID", B.f_SMT_ID) = B.f_Left_Qty
    End Function
    Private Shared Function Movements(IO_Table As String, Col As String, ID As Long) As Decimal
        ' In SQL, Sum over no rows is NULL. The IO table name comes from the definition and is
        ' written in brackets; the ID is passed as @p0.
        Dim dr As DataRow = ERP_Sql.PRow("Select Sum(Ac_IO*Qty) As Q From [" & IO_Table & "] Where " & Col & "=@p0", ID)
        ' A missing row also reads as 0 movements. A box with no movements therefore agrees only
        ' when its left quantity is 0.
        If dr Is Nothing Then Return 0
        Return DC.Isnull(dr("Q"), 0)
    End Function
    ''' <summary>
    ''' The state of a box's stock record: 资料正常 when it is in stock and its left quantity
    ''' agrees with its movements; No_WH_At_All when it has no record; Err_Box_Inv_Not_In_Stock
    ''' when nothing is left in it; Inv_Info_Null when the quantities disagree.
    ''' </summary>
    Public Shared Function Check_Box_Storage_Info_Oneness_Status(B As t_Bu_Part_Box_Basic) As t_Bu_Part_Box_Definition.Label_Err
        ' An unloaded record is reported as having no stock record at all, before any definition
        ' is looked up.
        If B Is Nothing OrElse B.IDValue <= 0 Then Return t_Bu_Part_Box_Definition.Label_Err.No_WH_At_All
        Dim D As t_Bu_Part_Box_Definition = Definition_Of(B.Table)
        ' A missing definition is passed on as Nothing. Box_Status reports that as Inv_Info_Null
        ' unless the box is already empty.
        Return Box_Status(B.f_Left_Qty, B.f_Empty, If(D Is Nothing, Nothing, D.f_Bu_Part_Box_Basic_IO), "SMLI_ID", B.f_SMLI_ID)
    End Function
    Public Shared Function Check_Box_Storage_Info_Oneness_Status(B As t_Bu_Part_Box_Middle) As t_Bu_Part_Box_Definition.Label_Err
        If B Is Nothing OrElse B.IDValue <= 0 Then Return t_Bu_Part_Box_Definition.Label_Err.No_WH_At_All
        Dim D As t_Bu_Part_Box_Definition = Definition_By(t_Bu_Part_Box_Definition.c_Bu_Part_Box_Middle, B.Table)
        Return Box_Status(B.f_Left_Qty, B.f_Empty, If(D Is Nothing, Nothing, D.f_Bu_Part_Box_Middle_IO), "SMM_ID", B.f_SMM_ID)
    End Function
    Public Shared Function Check_Box_Storage_Info_Oneness_Status(B As t_Bu_Part_Box_Top) As t_Bu_Part_Box_Definition.Label_Err
        If B Is Nothing OrElse B.IDValue <= 0 Then Return t_Bu_Part_Box_Definition.Label_Err.No_WH_At_All
        Dim D As t_Bu_Part_Box_Definition = Definition_By(t_Bu_Part_Box_Definition.c_Bu_Part_Box_Top, B.Table)
        Return Box_Status(B.f_Left_Qty, B.f_Empty, If(D Is Nothing, Nothing, D.f_Bu_Part_Box_Top_IO), "SMT_ID", B.f_SMT_ID)
    End Function
    Private Shared Function Box_Status(Left_Qty As Decimal, Empty As Boolean, IO_Table As String, Col As String, ID As Long) As t_Bu_Part_Box_Definition.Label_Err
        ' Emptiness is tested first. An empty box, or one with 0 left, reports
        ' Err_Box_Inv_Not_In_Stock without querying its movements.
        If Empty OrElse Left_Qty <= 0 Then Return t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock
        ' OrElse skips the query when there is no IO table. Otherwise, a left quantity that
        ' differs from the movement sum gives Inv_Info_Null.
        If IO_Table Is Nothing OrElse Movements(IO_Table, Col, ID) <> Left_Qty Then Return t_Bu_Part_Box_Definition.Label_Err.Inv_Info_Null
        Return t_Bu_Part_Box_Definition.Label_Err.资料正常
    End Function

    ''' <summary>
    ''' Freezes a top box (pallet) for a quality issue: it and every middle box and package in
    ''' it are marked Freezed, so they cannot be issued. Returns the committed Op, or Nothing
    ''' when it failed (nothing changed).
    ''' </summary>
    Public Shared Function op_Logis_Freeze(Def As t_Bu_Part_Box_Definition, Top As t_Bu_Part_Box_Top) As Op
        ' The three freeze overloads and the three undo overloads differ only in the box level
        ' they start from. Each runs in its own Op and commits it before returning.
        Return Freeze_Top(Def, Top, True)
    End Function
    ''' <summary>Freezes one package (see the top box form).</summary>
    Public Shared Function op_Logis_Freeze(Def As t_Bu_Part_Box_Definition, Basic As t_Bu_Part_Box_Basic) As Op
        Return Freeze_Basic(Def, Basic, True)
    End Function
    ''' <summary>Freezes a middle box and every package in it.</summary>
    Public Shared Function op_Logis_Freeze(Def As t_Bu_Part_Box_Definition, Middle As t_Bu_Part_Box_Middle) As Op
        Return Freeze_Middle(Def, Middle, True)
    End Function
    ''' <summary>Lifts the freeze of a top box and of everything in it.</summary>
    Public Shared Function op_Logis_Freeze_Undo(Def As t_Bu_Part_Box_Definition, Top As t_Bu_Part_Box_Top) As Op
        Return Freeze_Top(Def, Top, False)
    End Function
    ''' <summary>Lifts the freeze of one package.</summary>
    Public Shared Function op_Logis_Freeze_Undo(Def As t_Bu_Part_Box_Definition, Basic As t_Bu_Part_Box_Basic) As Op
        Return Freeze_Basic(Def, Basic, False)
    End Function
    ''' <summary>Lifts the freeze of a middle box and of every package in it.</summary>
    Public Shared Function op_Logis_Freeze_Undo(Def As t_Bu_Part_Box_Definition, Middle As t_Bu_Part_Box_Middle) As Op
        Return Freeze_Middle(Def, Middle, False)
    End Function
    Private Shared Function Freeze_Top(Def As t_Bu_Part_Box_Definition, Top As t_Bu_Part_Box_Top, Freezed As Boolean) As Op
        ' An unloaded top box gives Nothing without opening a transaction.
        If Top Is Nothing OrElse Top.IDValue <= 0 Then Return Nothing
        Dim mop As Op = Nothing
        Try
            ' mop is created inside Try, so a failure while creating it also reaches the Catch,
            ' where mop is still Nothing.
            mop = New Op(0, "op_Logis_Freeze", False, False, "")
            ' The box is loaded again from the unit's top-box table inside the transaction, and
            ' only the Freezed column is written. Other changes held in the caller's object are
            ' not saved.
            Dim T As New t_Bu_Part_Box_Top(mop, Def.f_Bu_Part_Box_Top, Top.f_SMT_ID)
            T.f_Freezed = Freezed
            T.Update(mop, t_Bu_Part_Box_Top.c_Freezed)
            ' PM, with ID 0, only serves to run SmartQuery on the middle-box table. The query
            ' selects the SMM_ID of every middle box whose SMT_ID is this top box.
            Dim PM As New t_Bu_Part_Box_Middle(mop, Def.f_Bu_Part_Box_Middle, 0)
            For Each dr As DataRow In PM.SmartQuery("SMM_ID", "SMT_ID", New Object() {Top.f_SMT_ID}).Rows
                Dim M As New t_Bu_Part_Box_Middle(mop, Def.f_Bu_Part_Box_Middle, CLng(dr("SMM_ID")))
                M.f_Freezed = Freezed
                M.Update(mop, t_Bu_Part_Box_Middle.c_Freezed)
            Next
            ' Packages are found by their own SMT_ID, so packages lying directly in the top box
            ' and those inside its middle boxes are all marked in one pass.
            Freeze_Packages(mop, Def, "SMT_ID", Top.f_SMT_ID, Freezed)
            mop.Commit()
            ' The caller's object gets the new flag only after the commit. On failure it keeps its
            ' old flag, matching the database.
            Top.f_Freezed = Freezed
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            ' The exception is not rethrown; Nothing is the only sign of failure, after AfterFail
            ' has handled the Op.
            Return Nothing
        End Try
    End Function
    Private Shared Function Freeze_Middle(Def As t_Bu_Part_Box_Definition, Middle As t_Bu_Part_Box_Middle, Freezed As Boolean) As Op
        If Middle Is Nothing OrElse Middle.IDValue <= 0 Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Logis_Freeze", False, False, "")
            Dim M As New t_Bu_Part_Box_Middle(mop, Def.f_Bu_Part_Box_Middle, Middle.f_SMM_ID)
            M.f_Freezed = Freezed
            M.Update(mop, t_Bu_Part_Box_Middle.c_Freezed)
            ' Packages of this middle box are found by SMM_ID. The top box it sits in keeps its
            ' flag.
            Freeze_Packages(mop, Def, "SMM_ID", Middle.f_SMM_ID, Freezed)
            mop.Commit()
            Middle.f_Freezed = Freezed
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            Return Nothing
        End Try
    End Function
    ''' <summary>Marks every package of the box whose ID stands in column Col.</summary>
    Private Shared Sub Freeze_Packages(mop As Op, Def As t_Bu_Part_Box_Definition, Col As String, ID As Long, Freezed As Boolean)
        ' Used like PM in Freeze_Top: an object with ID 0 on the basic-box table that only runs
        ' the query for the packages' SMLI_ID values.
        Dim PB As New t_Bu_Part_Box_Basic(mop, Def.f_Bu_Part_Box_Basic, 0)
        For Each dr As DataRow In PB.SmartQuery("SMLI_ID", Col, New Object() {ID}).Rows
            Dim B As New t_Bu_Part_Box_Basic(mop, Def.f_Bu_Part_Box_Basic, CLng(dr("SMLI_ID")))
            B.f_Freezed = Freezed
            B.Update(mop, t_Bu_Part_Box_Basic.c_Freezed)
        Next
    End Sub
    Private Shared Function Freeze_Basic(Def As t_Bu_Part_Box_Definition, Basic As t_Bu_Part_Box_Basic, Freezed As Boolean) As Op
        If Basic Is Nothing OrElse Basic.IDValue <= 0 Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Logis_Freeze", False, False, "")
            ' Only the package itself changes. The middle and top boxes around it keep their
            ' flags.
            Dim B As New t_Bu_Part_Box_Basic(mop, Def.f_Bu_Part_Box_Basic, Basic.f_SMLI_ID)
            B.f_Freezed = Freezed
            B.Update(mop, t_Bu_Part_Box_Basic.c_Freezed)
            mop.Commit()
            Basic.f_Freezed = Freezed
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Moves a top box (pallet) with everything in it to another storage place: the box records
    ''' get the new area and unit, and the left quantity of each package moves between the places
    ''' in the unit's storage-area stock (one movement out of the old place and one into the new).
    ''' True when it was done.
    ''' </summary>
    Public Shared Function op_Logis_Move(Def As t_Bu_Part_Box_Definition, Top As t_Bu_Part_Box_Top, Ist_ID As Integer, Sub_Ist_ID As Integer) As Boolean
        If Top Is Nothing OrElse Top.IDValue <= 0 Then Return False
        ' The package and middle-box IDs are read from the unit's own tables named in Def, before
        ' the transaction starts and without mop.
        Dim Basics As DataTable = ERP_Sql.PTable("Select SMLI_ID From [" & Def.f_Bu_Part_Box_Basic & "] Where SMT_ID=@p0", Top.f_SMT_ID)
        Dim Middles As DataTable = ERP_Sql.PTable("Select SMM_ID From [" & Def.f_Bu_Part_Box_Middle & "] Where SMT_ID=@p0", Top.f_SMT_ID)
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Logis_Move", False, False, "")
            Dim T As New t_Bu_Part_Box_Top(mop, Def.f_Bu_Part_Box_Top, Top.f_SMT_ID)
            T.f_Ist_ID = Ist_ID
            T.f_Sub_Ist_ID = Sub_Ist_ID
            ' Update receives both column names as one comma-separated list, so only the two place
            ' columns are written.
            T.Update(mop, t_Bu_Part_Box_Top.c_Ist_ID & "," & t_Bu_Part_Box_Top.c_Sub_Ist_ID)
            For Each dr As DataRow In Middles.Rows
                Dim M As New t_Bu_Part_Box_Middle(mop, Def.f_Bu_Part_Box_Middle, CLng(dr("SMM_ID")))
                M.f_Ist_ID = Ist_ID
                M.f_Sub_Ist_ID = Sub_Ist_ID
                M.Update(mop, t_Bu_Part_Box_Middle.c_Ist_ID & "," & t_Bu_Part_Box_Middle.c_Sub_Ist_ID)
            Next
            For Each dr As DataRow In Basics.Rows
                ' Each package is loaded again inside mop. Move_Basic therefore compares the
                ' target place with the place stored in the database, not with a caller's object.
                Move_Basic(mop, Def, New t_Bu_Part_Box_Basic(mop, Def.f_Bu_Part_Box_Basic, CLng(dr("SMLI_ID"))), Ist_ID, Sub_Ist_ID)
            Next
            mop.Commit()
            ' The caller's object takes the new place only after the commit, so after a failure it
            ' still shows the old place.
            Top.f_Ist_ID = Ist_ID
            Top.f_Sub_Ist_ID = Sub_Ist_ID
            Return True
        Catch ex As Exception
            Op.AfterFail(mop)
            ' Any failure ends in AfterFail and False; unlike Adjust_POI, nothing is rethrown.
            Return False
        End Try
    End Function
    ''' <summary>Moves one package to another storage place (see the top box form).</summary>
    Public Shared Function op_Logis_Move(Def As t_Bu_Part_Box_Definition, Basic As t_Bu_Part_Box_Basic, Ist_ID As Integer, Sub_Ist_ID As Integer) As Boolean
        If Basic Is Nothing OrElse Basic.IDValue <= 0 Then Return False
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Logis_Move", False, False, "")
            ' For a single package, Move_Basic books the stock movements and writes the new place
            ' in the same transaction.
            Move_Basic(mop, Def, New t_Bu_Part_Box_Basic(mop, Def.f_Bu_Part_Box_Basic, Basic.f_SMLI_ID), Ist_ID, Sub_Ist_ID)
            mop.Commit()
            Basic.f_Ist_ID = Ist_ID
            Basic.f_Sub_Ist_ID = Sub_Ist_ID
            Return True
        Catch ex As Exception
            Op.AfterFail(mop)
            Return False
        End Try
    End Function
    ''' <summary>Moves a middle box with every package in it to another storage place.</summary>
    Public Shared Function op_Logis_Move(Def As t_Bu_Part_Box_Definition, Middle As t_Bu_Part_Box_Middle, Ist_ID As Integer, Sub_Ist_ID As Integer) As Boolean
        If Middle Is Nothing OrElse Middle.IDValue <= 0 Then Return False
        ' Packages of the middle box are looked up by SMM_ID before the transaction, as in the
        ' top-box overload.
        Dim Basics As DataTable = ERP_Sql.PTable("Select SMLI_ID From [" & Def.f_Bu_Part_Box_Basic & "] Where SMM_ID=@p0", Middle.f_SMM_ID)
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Logis_Move", False, False, "")
            Dim M As New t_Bu_Part_Box_Middle(mop, Def.f_Bu_Part_Box_Middle, Middle.f_SMM_ID)
            M.f_Ist_ID = Ist_ID
            M.f_Sub_Ist_ID = Sub_Ist_ID
            M.Update(mop, t_Bu_Part_Box_Middle.c_Ist_ID & "," & t_Bu_Part_Box_Middle.c_Sub_Ist_ID)
            For Each dr As DataRow In Basics.Rows
                Move_Basic(mop, Def, New t_Bu_Part_Box_Basic(mop, Def.f_Bu_Part_Box_Basic, CLng(dr("SMLI_ID"))), Ist_ID, Sub_Ist_ID)
            Next
            mop.Commit()
            Middle.f_Ist_ID = Ist_ID
            Middle.f_Sub_Ist_ID = Sub_Ist_ID
            Return True
        Catch ex As Exception
            Op.AfterFail(mop)
            Return False
        End Try
    End Function
    Private Shared Sub Move_Basic(mop As Op, Def As t_Bu_Part_Box_Definition, B As t_Bu_Part_Box_Basic, Ist_ID As Integer, Sub_Ist_ID As Integer)
        ' Nothing is written when the package is already at both the target area and the target
        ' unit. Moving a box to where it already is books no movements.
        If B.f_Ist_ID = Ist_ID AndAlso B.f_Sub_Ist_ID = Sub_Ist_ID Then Exit Sub
        ' An empty package changes place without any stock movement. Movements are booked only
        ' when the unit's storage definition names an inventory table.
        If B.f_Left_Qty > 0 Then
            ' The storage definition is read per package through mop, keyed by the Bu_ID taken
            ' from the box definition.
            Dim S2 As New t_Account_Storage_Part2_Definition(mop, CLng(Def.f_Bu_ID))
            If DC.NotNull(S2.f_Table_Storage_Inv) <> "" Then
                ' Way -1 books the left quantity out of the old place (the package's stored Ist_ID
                ' and Sub_Ist_ID), and Way 1 books it into the new one. Example: 40 left, moving
                ' from area A to area B, gives -40 at A and +40 at B, so the unit's total is
                ' unchanged.
                For Each Way In New Integer() {-1, 1}
                    ' A fresh IO object is made for each direction and booked at once through
                    ' Book, in the same transaction.
                    Dim IO As New t_Account_Storage_Part2_IO(S2.f_Table_Storage_Account)
                    IO.Fill_All(B.f_Item_ID, B.f_IV_ID, 0, B.f_LotID, B.f_Left_Qty, If(Way < 0, B.f_Ist_ID, Ist_ID), If(Way < 0, B.f_Sub_Ist_ID, Sub_Ist_ID),
                                Way, 0, Def.f_Bu_ID, 2)
                    t_Account_Storage_Part2_Definition.Book(mop, S2, IO)
                Next
            End If
        End If
        ' The place changes only after the movements, because the outgoing movement reads the old
        ' place from B.
        B.f_Ist_ID = Ist_ID
        B.f_Sub_Ist_ID = Sub_Ist_ID
        B.Update(mop, t_Bu_Part_Box_Basic.c_Ist_ID & "," & t_Bu_Part_Box_Basic.c_Sub_Ist_ID)
    End Sub
#End Region

#Region "Orders"
    ''' <summary>
    ''' Spreads the delivered quantity over the order lines it is linked to (DS_Item_Income_POI),
    ''' earliest due date first: each link counts what is left of the quantity, up to the line's
    ''' order quantity. The links also take the delivery's date and quantity.
    ''' </summary>
    Public Sub Adjust_POI()
        ' Lines are ordered by the order line's due date, with DIP_ID breaking ties. This order
        ' decides which line gets the quantity first.
        Dim dt As DataTable = ERP_Sql.PTable("Select DIP_ID From DS_Item_Income_POI Where DII_ID=@p0 Order By POI_Due_Date, DIP_ID", IDValue)
        ' Without linked order lines there is nothing to spread, and no transaction is opened.
        If dt.Rows.Count = 0 Then Exit Sub
        Dim Rest As Decimal = f_DII_Qty
        Dim mop As New Op(0, "Adjust_POI", False, False, "")
        Try
            For Each dr As DataRow In dt.Rows
                Dim P As New t_DS_Item_Income_POI(mop, CLng(dr("DIP_ID")))
                ' Each link takes the smaller of what is left and the line's order quantity, never
                ' below 0. Example: DII_Qty 150 over lines of 100, 80 and 50 gives 100, 50 and 0.
                Dim q As Decimal = Math.Max(0, Math.Min(Rest, P.f_POI_Qty))
                P.f_Link_Qty = q
                ' Every link also gets the full delivery quantity and date, whatever share it
                ' takes.
                P.f_DII_Qty = f_DII_Qty
                P.f_DII_Date = f_DII_Date
                P.Update_DirtyCols(mop)
                Rest -= q
            Next
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            ' Unlike the box methods, failures here are rethrown after AfterFail, so the caller
            ' sees the exception.
            Throw
        End Try
    End Sub
#End Region

#Region "New deliveries"
    ''' <summary>
    ''' Registers a delivery of labelled boxes in one transaction: the DS_Item_Income record (for
    ''' company and unit, from a supplier or a work centre WC, of an item version, dated, with its
    ''' lot numbers, packing description, unit, package count and quantity) and one line
    ''' (DS_Item_Income_Item) per listed lot package, middle box and top box, which also get the
    ''' delivery's DII_ID and the lot. Goods a line sends back (生产线退回, 装配线返回未用完数量,
    ''' 辅料返回数量, 领料仓库发起) go straight to 待入库; everything else waits for the receiving point.
    ''' Supplier_Name defaults to the supplier's (or work centre's) name; a manifest ties the
    ''' delivery to its shipping note, and POI_IDs link it to purchase order lines. Returns the new
    ''' DII_ID, or 0 when it failed (nothing is stored).
    ''' </summary>
    Public Shared Function op_Insert_Supplier_Income_Box(Company_ID As Integer, Bu_ID As Integer, Supplier_ID As Integer, Item_ID As Integer, IV_ID As Integer,
                                                         DII_Date As Date, DII_LotNo As String, ManuLot As String, Package_Description As String, Unit As String,
                                                         Package_Qty As Integer, Qty As Decimal, SMLI_IDs As List(Of Long), SMM_IDs As List(Of Long), SMT_IDs As List(Of Long),
                                                         Remark As String, WSS_Case As t_DS_Item_Income_Case.enWSS_Case,
                                                         Supplier_Name As String, Manifest As t_DS_Item_Income_Manifest, POI_IDs As List(Of Long),
                                                         WC As t_P_WC, Lot As t_Lot) As Long
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Insert_Supplier_Income_Box", False, False, "")
            Dim D As New t_DS_Item_Income
            D.f_Company_ID = Company_ID
            D.f_Bu_ID = Bu_ID
            D.f_Supplier_ID = Supplier_ID
            ' Only Nothing triggers the default; an empty string passed in is kept as the supplier
            ' name. When both are given, the supplier's name wins over the work centre's.
            If Supplier_Name Is Nothing Then
                If Supplier_ID > 0 Then
                    Supplier_Name = New t_Supplier(mop, CLng(Supplier_ID)).f_Name
                ElseIf WC IsNot Nothing Then
                    Supplier_Name = WC.f_WC_Name
                End If
            End If
            D.f_Supplier_Name = Supplier_Name
            D.f_Item_ID = Item_ID
            D.f_IV_ID = IV_ID
            D.f_DII_Date = DII_Date
            D.f_DII_LotNo = DII_LotNo
            D.f_DII_Unit = Unit
            D.f_DII_Package_Qty = Package_Qty
            D.f_DII_Qty = Qty
            ' Rounds up, so 1000 over 3 packages gives 334. With no packages, the per-package
            ' quantity is left unset.
            If Package_Qty > 0 Then D.f_DII_SingleQty = Math.Ceiling(Qty / Package_Qty)
            D.f_Discrete_Qty = 0
            D.WSS_Case = WSS_Case
            ' Return cases skip the receiving point and inspection and wait straight for put-away.
            ' All other cases start at waitIncomeN.
            D.DII_Status = If(Cases_Return.Contains(WSS_Case), t_DS_Item_Income_Status.enDII_Status.待入库, t_DS_Item_Income_Status.enDII_Status.waitIncomeN)
            If Manifest IsNot Nothing Then D.f_DSIM_ID = Manifest.IDValue
            D.f_DII_Remark = Remark
            D.f_Deleted = False
            ' Inserted before the lines, because each line and each box record takes D.IDValue,
            ' which is known only after the insert.
            D.Insert(mop)
            ' 0 means no lot. The lines and box records then keep their own LotID, and
            ' Send_To_Warehouse creates a lot when the first box goes in.
            Dim LotID As Long = If(Lot Is Nothing, 0, Lot.f_LotID)

            ' A Nothing list counts as empty. A listed ID without a record throws the
            ' Package_Not_Exist text, which the Catch turns into AfterFail and a return of 0.
            For Each ID In If(SMLI_IDs, New List(Of Long))
                Dim B As New t_Supplier_Manu_Lot_Item(mop, ID)
                If B.IDValue <= 0 Then Throw New Exception(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Package_Not_Exist))
                ' A package line keeps all three IDs, a middle-box line sets SMLI_ID to 0, and a
                ' top-box line sets both lower IDs to 0. Send_To_Warehouse relies on exactly these
                ' zeros to tell the levels apart.
                Add_Line(mop, D, B.f_SMT_ID, B.f_SMM_ID, B.f_SMLI_ID, B.f_No, B.f_Box_Name, B.f_IQty, B.f_ManuLot, B.f_ManuDate, B.f_Code, LotID)
                ' The supplier's box record is tied to this delivery, its date and supplier, so
                ' the delivery can be found from the box.
                B.f_DII_ID = D.IDValue
                B.f_DII_Date = DII_Date
                B.f_Supplier_ID = Supplier_ID
                If LotID > 0 Then B.f_LotID = LotID
                B.Update_DirtyCols(mop)
            Next
            For Each ID In If(SMM_IDs, New List(Of Long))
                Dim B As New t_Supplier_Manu_Middle_Box(mop, ID)
                If B.IDValue <= 0 Then Throw New Exception(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Package_Not_Exist))
                Add_Line(mop, D, B.f_SMT_ID, B.f_SMM_ID, 0, B.f_No, B.f_Box_Name, B.f_IQty, B.f_ManuLot, B.f_ManuDate, B.f_Code, LotID)
                B.f_DII_ID = D.IDValue
                B.f_DII_Date = DII_Date
                B.f_Supplier_ID = Supplier_ID
                If LotID > 0 Then B.f_LotID = LotID
                B.Update_DirtyCols(mop)
            Next
            For Each ID In If(SMT_IDs, New List(Of Long))
                Dim B As New t_Supplier_Manu_Top_Box(mop, ID)
                If B.IDValue <= 0 Then Throw New Exception(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Package_Not_Exist))
                Add_Line(mop, D, B.f_SMT_ID, 0, 0, B.f_No, B.f_Box_Name, B.f_IQty, B.f_ManuLot, B.f_ManuDate, B.f_Code, LotID)
                B.f_DII_ID = D.IDValue
                B.f_DII_Date = DII_Date
                B.f_Supplier_ID = Supplier_ID
                If LotID > 0 Then B.f_LotID = LotID
                B.Update_DirtyCols(mop)
            Next
            For Each POI In If(POI_IDs, New List(Of Long))
                ' Each purchase order line gets a link row carrying the whole delivery quantity.
                ' Adjust_POI later spreads that quantity over these links.
                mop.Insert("DS_Item_Income_POI", "DII_ID,POI_ID,DII_Date,DII_Qty", New Object() {D.IDValue, POI, DII_Date, Qty}, "DIP_ID")
            Next
            mop.Commit()
            Return D.IDValue
        Catch ex As Exception
            Op.AfterFail(mop)
            ' 0 is the only sign of failure; the exception text, such as Package_Not_Exist, is not
            ' passed on.
            Return 0
        End Try
    End Function
    Private Shared Sub Add_Line(mop As Op, D As t_DS_Item_Income, SMT_ID As Long, SMM_ID As Long, SMLI_ID As Long, No As Integer, Box_Name As String,
                                Box_Qty As Decimal, ManuLot As String, ManuDate As Date, Code As String, LotID As Long)
        Dim L As New t_DS_Item_Income_Item
        L.f_DII_ID = D.IDValue
        L.f_Bu_ID = D.f_Bu_ID
        L.f_Supplier_ID = D.f_Supplier_ID
        L.f_SMT_ID = SMT_ID
        L.f_SMM_ID = SMM_ID
        L.f_SMLI_ID = SMLI_ID
        L.f_Item_ID = D.f_Item_ID
        L.f_IV_ID = D.f_IV_ID
        L.f_No = No
        L.f_Box_Name = Box_Name
        L.f_Box_Qty = Box_Qty
        L.f_ManuLot = ManuLot
        ' A ManuDate of Date.MinValue, the value of an unset Date, means no date and leaves the
        ' column unset.
        If ManuDate > Date.MinValue Then L.f_ManuDate = ManuDate
        L.f_Code = Code
        If LotID > 0 Then L.f_LotID = LotID
        ' Every new line starts outside the warehouse. Send_To_Warehouse sets it True when the box
        ' is put in stock.
        L.f_WarehouseIn = False
        L.Insert(mop)
    End Sub
#End Region

#Region "Put-away into the warehouse"
    ''' <summary>
    ''' The parts-book title a delivery is booked in under, by how it came in (the numbers of the
    ''' parts books: 1 采购零部件入库, 4 供应仓库退回, 5 加工直入, 13 其他入). Inner_Bu: goods of
    ''' another unit of the group whose issue is booked by the automatic account between the units,
    ''' so they come in as made inside (5).
    ''' </summary>
    Private Shared Function In_Title(Case_ As t_DS_Item_Income_Case.enWSS_Case, Inner_Bu As Boolean) As Integer
        ' The checks run in this order. Inner_Bu overrides everything, and 转厂, though it is listed
        ' in Cases_Inner, gives 1 unless Inner_Bu is set.
        If Inner_Bu Then Return 5
        If Cases_Return.Contains(Case_) Then Return 4
        If Cases_Supplier.Contains(Case_) OrElse Case_ = t_DS_Item_Income_Case.enWSS_Case.转厂 Then Return 1
        If Cases_Inner.Contains(Case_) Then Return 5
        ' A case in none of the lists checked above, such as Outer, Rework or 物流其他来料, falls
        ' through to 13.
        Return 13
    End Function

    ''' <summary>
    ''' Puts one box of a run (Send) into the unit's stock at storage area Ist_ID, unit Sub_Ist_ID,
    ''' in one transaction: a lot for the delivery (made on its first box), an account sheet and
    ''' an incoming entry in the unit's parts book (with the delivery, box and run IDs), stock rows
    ''' of the box and of the boxes in it in the unit's box tables with their incoming movements,
    ''' the quantity in the storage-area stock, the box lines marked WarehouseIn, the delivery's
    ''' warehouse acceptance (all sent once its last box is in) and the run done once all its
    ''' boxes are in. Returns the committed Op (OP_Result: the ledger entry's Ac_ID), or Nothing when
    ''' it failed (nothing is stored).
    ''' </summary>
    Public Shared Function op_Logis_Send_To_Warehouse(Send As t_DS_Item_Income_Send, DIII As t_DS_Item_Income_Item, Ist_ID As Integer, Sub_Ist_ID As Integer) As Op
        ' False here: the entry's title then comes from the delivery's way of coming in.
        Return Send_To_Warehouse(Send, DIII, Ist_ID, Sub_Ist_ID, False)
    End Function
    ''' <summary>
    ''' The same for goods from another unit of the group (转厂) whose issue the automatic account
    ''' between the two units books: they come in as made inside the group.
    ''' </summary>
    Public Shared Function op_Logis_Send_To_Warehouse_Inner_Bu(Send As t_DS_Item_Income_Send, DIII As t_DS_Item_Income_Item, Ist_ID As Integer, Sub_Ist_ID As Integer) As Op
        Return Send_To_Warehouse(Send, DIII, Ist_ID, Sub_Ist_ID, True)
    End Function

    Private Shared Function Send_To_Warehouse(Send As t_DS_Item_Income_Send, DIII As t_DS_Item_Income_Item, Ist_ID As Integer, Sub_Ist_ID As Integer, Inner_Bu As Boolean) As Op
        ' A line already marked WarehouseIn returns Nothing before anything is read, so a repeated
        ' call for the same box books nothing.
        If DIII Is Nothing OrElse DIII.IDValue <= 0 OrElse DIII.f_WarehouseIn Then Return Nothing
        ' Everything is read first; the transaction then only writes.
        Dim D As New t_DS_Item_Income(DIII.f_DII_ID)
        ' The delivery is read without the Op because nothing is written yet. DM below reloads it
        ' inside the transaction to change it.
        If D.IDValue <= 0 Then Return Nothing
        ' Picks the active parts book with the highest Ac_Book_ID for the unit; a NULL Active
        ' counts as active. Ac_Table names the ledger table the entry goes into.
        Dim Book As DataRow = ERP_Sql.PRow("Select Top 1 Ac_Book_ID, Ac_Table From Bu_Ac Where Bu_ID=@p0 And Ac_Type=@p1 And IsNull(Active,1)=1 Order By Ac_Book_ID Desc",
                                           DIII.f_Bu_ID, CInt(Ac_Book_Type.零部件帐))
        If Book Is Nothing Then Return Nothing
        ' The unit's box definition names the box stock tables and their IO tables. Without it
        ' there is nowhere to store the boxes.
        Dim Def As New t_Bu_Part_Box_Definition(CLng(DIII.f_Bu_ID))
        If Def.f_Bu_ID <= 0 Then Return Nothing
        Dim S2 As New t_Account_Storage_Part2_Definition(CLng(DIII.f_Bu_ID))
        Dim Lines As DataTable = ERP_Sql.PTable("Select * From DS_Item_Income_Item Where DII_ID=@p0", D.IDValue)
        ' The box and the boxes in it: a top box holds the lines of its SMT_ID, a middle box those of its SMM_ID.
        Dim Mine As New List(Of DataRow)
        ' Selects the lines this put-away covers. For a middle-box line with SMM_ID 8 and SMLI_ID
        ' 0, Mine gets that line and every package line with SMM_ID 8. A top-box line with SMT_ID
        ' 5 and no lower IDs takes every line with SMT_ID 5.
        For Each r As DataRow In Lines.Rows
            Dim T As Long = DC.Isnull(r("SMT_ID"), 0), M As Long = DC.Isnull(r("SMM_ID"), 0), L As Long = DC.Isnull(r("SMLI_ID"), 0)
            If CLng(r("DIII_ID")) = DIII.IDValue Then
                Mine.Add(r)
            ElseIf DIII.f_SMLI_ID = 0 AndAlso DIII.f_SMM_ID = 0 AndAlso DIII.f_SMT_ID > 0 AndAlso T = DIII.f_SMT_ID Then
                Mine.Add(r)
            ElseIf DIII.f_SMLI_ID = 0 AndAlso DIII.f_SMM_ID > 0 AndAlso M = DIII.f_SMM_ID AndAlso L > 0 Then
                Mine.Add(r)
            End If
        Next
        Dim LotID As Long = DIII.f_LotID
        ' Without a lot on the scanned line, the first line of the delivery that has one provides
        ' it, so the boxes of a delivery end up sharing one lot.
        If LotID <= 0 Then
            For Each r As DataRow In Lines.Rows
                If DC.Isnull(r("LotID"), 0) > 0 Then LotID = CLng(r("LotID")) : Exit For
            Next
        End If
        Dim Left_Out As Integer = 0
        For Each r As DataRow In Lines.Rows
            ' Counts the lines that will still be outside once this box and its contents are in. 0
            ' means this is the delivery's last put-away.
            If Not DC.Isnull(r("WarehouseIn"), False) AndAlso Not Mine.Contains(r) Then Left_Out += 1
        Next
        Dim Run_Left As Integer = 0
        If Send IsNot Nothing AndAlso Send.IDValue > 0 Then
            ' Counts the run's lines not yet in stock, minus those this call puts in. Example: 5
            ' open lines in the run, 2 of them in Mine, leaves 3, so the run stays open; it closes
            ' when the count reaches 0.
            Dim RL As DataRow = ERP_Sql.PRow("Select Count(*) As N From DS_Item_Income_Item Where DIIS=@p0 And IsNull(WarehouseIn,0)=0", Send.IDValue)
            Run_Left = CInt(RL("N"))
            For Each r As DataRow In Mine
                If DC.Isnull(r("DIIS"), 0) = Send.IDValue Then Run_Left -= 1
            Next
        End If
        Dim Place As String = ""
        ' The sub-area name wins. With neither ID positive, the place description stays empty.
        If Sub_Ist_ID > 0 Then
            Place = New t_Item_Storage_Sub(CLng(Sub_Ist_ID)).Get_Full_Name
        ElseIf Ist_ID > 0 Then
            Place = New t_Item_Storage(CLng(Ist_ID)).Get_Full_Name
        End If
        Dim Title As Integer = In_Title(D.WSS_Case, Inner_Bu)
        ' Uses the delivery's own unit, or the item's unit when the delivery has none.
        Dim Unit As String = If(DC.NotNull(D.f_DII_Unit) <> "", D.f_DII_Unit, If(D.objItem_ID Is Nothing, "", D.objItem_ID.f_Item_Unit))
        ' With a run, its sender is the recorded person. Without a run, the person who committed
        ' the delivery is used, with an empty name.
        Dim HR As Integer = If(Send Is Nothing, D.f_DII_Commited_By_Who, Send.f_Sender)
        Dim HR_Name As String = If(Send Is Nothing, "", Send.f_Sender_Name)

        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "op_Logis_Send_To_Warehouse", False, False, "")
            Dim Now_ As Date = DC.Get_Db_Now()
            If LotID <= 0 Then
                ' One lot for the whole delivery: its quantity is DII_Qty, not this box's, and it
                ' is stored in good status under the chosen title.
                LotID = mop.Insert("Lot", "LotNo,LotDate,LotStatus_ID,IV_ID,LotQty,LotBu_ID,LotAc_Book_ID,Source_ID,Source_Name,In_Title_ID,ManuLotNo",
                                   New Object() {D.f_DII_LotNo, Now_, CInt(LotStatus.良品), D.f_IV_ID, D.f_DII_Qty, D.f_Bu_ID, Book("Ac_Book_ID"),
                                                 D.f_Supplier_ID, D.f_Supplier_Name, Title, DIII.f_ManuLot}, "LotID")
            End If
            ' One incoming account sheet per put-away, dated by the database clock read above,
            ' with year, month and day also stored separately.
            Dim SID As Long = mop.Insert("Account_Sheet", "IO,Date,Entity,Entity_Name,Title,Warehouse,Recorder,Account,Ac_Book_ID,Bu_ID,Y,M,D",
                                         New Object() {1, Now_, D.f_Supplier_ID, D.f_Supplier_Name, Title, HR, HR, Book("Ac_Table"), Book("Ac_Book_ID"),
                                                       D.f_Bu_ID, Now_.Year, Now_.Month, Now_.Day}, "SID")
            ' The ledger entry books the scanned box's Box_Qty once and records all its level IDs
            ' and the run's ID (0 without a run). Its Ac_ID links the box movements below.
            Dim Ac_ID As Long = mop.Insert(CStr(Book("Ac_Table")),
                "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,LotID,AcLotNo,Ac_Entity,Ac_Entity_Name,Ac_Unit,Recorder,SID,Status_ID,SA_Des,Y,M,D,DII_ID,DIII_ID,SMLI_ID,SMM_ID,SMT_ID,DIIS_ID",
                New Object() {Now_, 1, Title, DIII.f_Box_Qty, DIII.f_Item_ID, DIII.f_IV_ID, LotID, D.f_DII_LotNo, D.f_Supplier_ID, D.f_Supplier_Name, Unit, HR, SID,
                              CInt(LotStatus.良品), Place, Now_.Year, Now_.Month, Now_.Day, D.IDValue, DIII.IDValue, DIII.f_SMLI_ID, DIII.f_SMM_ID, DIII.f_SMT_ID,
                              If(Send Is Nothing, 0L, Send.IDValue)}, "Ac_ID")

            ' Each selected line gets one stock record at its deepest level: a package in the
            ' basic table, a middle box in the middle table, a top box in the top table. Left_Qty
            ' starts equal to Box_Qty, and the record starts neither frozen nor empty.
            For Each r As DataRow In Mine
                Dim T As Long = DC.Isnull(r("SMT_ID"), 0), M As Long = DC.Isnull(r("SMM_ID"), 0), L As Long = DC.Isnull(r("SMLI_ID"), 0)
                Dim Q As Decimal = DC.Isnull(r("Box_Qty"), 0)
                Dim Fields As String = "SMT_ID,SMM_ID,SMLI_ID,LotID,Item_ID,IV_ID,Box_Name,No,ManuLot,Box_Qty,Left_Qty,Ist_ID,Sub_Ist_ID,Freezed,Empty"
                Dim Values As Object() = {T, M, L, LotID, r("Item_ID"), r("IV_ID"), r("Box_Name"), r("No"), r("ManuLot"), Q, Q, Ist_ID, Sub_Ist_ID, False, False}
                ' Every IO row is an incoming movement (Ac_IO 1) of the line's full quantity. The
                ' movement check therefore agrees with Left_Qty right after the put-away.
                Dim IO_Values As Object() = {L, M, T, LotID, Ac_ID, 1, Q}
                ' The supplier's box record takes the lot too: the issue screens read it from there.
                If L > 0 Then
                    mop.Insert(Def.f_Bu_Part_Box_Basic, Fields, Values, "")
                    mop.Insert(Def.f_Bu_Part_Box_Basic_IO, "SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty", IO_Values, "IO_ID")
                    mop.Update("Supplier_Manu_Lot_Item", "LotID", New Object() {LotID}, "SMLI_ID", L)
                ElseIf M > 0 Then
                    ' The field list without SMLI_ID and the values without index 2 stay in step:
                    ' the middle table gets 14 columns, starting SMT_ID, SMM_ID, LotID.
                    mop.Insert(Def.f_Bu_Part_Box_Middle, Fields.Replace("SMLI_ID,", ""), Values.Where(Function(v, i) i <> 2).ToArray, "")
                    mop.Insert(Def.f_Bu_Part_Box_Middle_IO, "SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty", IO_Values, "IO_ID")
                    mop.Update("Supplier_Manu_Middle_Box", "LotID", New Object() {LotID}, "SMM_ID", M)
                ElseIf T > 0 Then
                    ' Dropping indexes 1 and 2 removes SMM_ID and SMLI_ID, matching the field list
                    ' with both names taken out: 13 columns.
                    mop.Insert(Def.f_Bu_Part_Box_Top, Fields.Replace("SMM_ID,SMLI_ID,", ""), Values.Where(Function(v, i) i <> 1 AndAlso i <> 2).ToArray, "")
                    mop.Insert(Def.f_Bu_Part_Box_Top_IO, "SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty", IO_Values, "IO_ID")
                    mop.Update("Supplier_Manu_Top_Box", "LotID", New Object() {LotID}, "SMT_ID", T)
                End If
                ' The line is reloaded inside mop and receives the lot, which may be the one
                ' created above.
                Dim Line As New t_DS_Item_Income_Item(mop, CLng(r("DIII_ID")))
                Line.f_WarehouseIn = True
                Line.f_LotID = LotID
                Line.Update_DirtyCols(mop)
            Next

            ' The storage-area stock gets one incoming entry for the scanned box's quantity, but
            ' only when the unit's storage definition names an inventory table.
            If DC.NotNull(S2.f_Table_Storage_Inv) <> "" Then
                Dim IO As New t_Account_Storage_Part2_IO(S2.f_Table_Storage_Account)
                IO.Fill_All(DIII.f_Item_ID, DIII.f_IV_ID, Ac_ID, LotID, DIII.f_Box_Qty, Ist_ID, Sub_Ist_ID, 1, D.f_Company_ID, D.f_Bu_ID, 3)
                t_Account_Storage_Part2_Definition.Book(mop, S2, IO)
            End If

            ' Reloaded inside the transaction, so the accepted quantity adds to the stored value:
            ' 100 already in plus a box of 50 gives 150.
            Dim DM As New t_DS_Item_Income(mop, D.IDValue)
            DM.f_Logis_Warehouse_Accept_Commited = True
            DM.f_Logis_Warehouse_Accept_Commited_By_Who = HR
            DM.f_Logis_Warehouse_Accept_Commited_By_Who_Name = HR_Name
            DM.f_Logis_Warehouse_Accept_Commited_Time = Now_
            DM.f_Logis_Warehouse_Accept_Time = Now_
            DM.f_Logis_Warehouse_Accept_W_Man_HR_ID = HR
            DM.f_Logis_Warehouse_Accept_W_Man_HR_Name = HR_Name
            DM.f_Logis_Warehouse_Accept_Qty = DM.f_Logis_Warehouse_Accept_Qty + DIII.f_Box_Qty
            ' Only the last put-away sets All_Sent and leaves the status as it was. Every earlier
            ' put-away sets 部分入库.
            If Left_Out = 0 Then
                DM.f_Logis_Warehouse_All_Sent = True
            Else
                DM.DII_Status = t_DS_Item_Income_Status.enDII_Status.部分入库
            End If
            DM.Update_DirtyCols(mop)

            ' The run is marked done once none of its lines is left outside after this call. A
            ' call without a run skips this step.
            If Send IsNot Nothing AndAlso Send.IDValue > 0 AndAlso Run_Left <= 0 Then
                Dim SM As New t_DS_Item_Income_Send(mop, Send.IDValue)
                SM.f_OP_Done = True
                SM.f_Done_Time = Now_
                SM.Update_DirtyCols(mop)
            End If
            ' The ledger entry's ID reaches the caller through the returned Op.
            mop.OP_Result = Ac_ID
            mop.Commit()
            ' The caller's line object is updated only after the commit, so after a failure it
            ' still reads as not in stock.
            DIII.f_WarehouseIn = True
            DIII.f_LotID = LotID
            Return mop
        Catch ex As Exception
            Op.AfterFail(mop)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Shared"
    ''' <summary>
    ''' The delivery a scanned label names: a delivery label or one of its package labels
    ''' (RaldatecBarcode); 0 for any other text.
    ''' </summary>
    Public Shared Function Get_DII_From_Barcode(Code As String) As Long
        ' Delegates entirely; no check of its own is added here.
        Return RaldatecBarcode.Decode_DII(Code)
    End Function

    ''' <summary>
    ''' A delivery list query: Where holds the conditions on D (DS_Item_Income), with values
    ''' @p0, @p1, ... in Values; Add appends one more condition and its values.
    ''' </summary>
    Friend Class DII_Query
        Public Where As New List(Of String)
        Public Values As New List(Of Object)
        ''' <summary>Adds Cond, whose values are written {0}, {1}, ... and given in V.</summary>
        Public Function Add(Cond As String, ParamArray V() As Object) As DII_Query
            Dim Names As New List(Of Object)
            For Each x In V
                ' Names are numbered from the current count, so a second condition continues where
                ' the first stopped. Example: with two values already stored, Add("D.DII_ID={0}",
                ' 7) writes D.DII_ID=@p2 and stores 7.
                Names.Add("@p" & Values.Count)
                Values.Add(x)
            Next
            ' Cond goes through String.Format, so a literal brace in it must be doubled.
            Where.Add(String.Format(Cond, Names.ToArray))
            Return Me
        End Function
        ''' <summary>The delivery's way of coming in is one of Cases.</summary>
        Public Function Cases(C() As t_DS_Item_Income_Case.enWSS_Case) As DII_Query
            ' Nothing or an empty array adds no condition, which lets callers pass Cases?.ToArray
            ' for an optional list.
            If C Is Nothing OrElse C.Length = 0 Then Return Me
            Dim Names As New List(Of String)
            For Each x In C
                Names.Add("@p" & Values.Count)
                Values.Add(CInt(x))
            Next
            ' Each case becomes its own parameter; three cases after two stored values give
            ' D.WSS_Case In (@p2,@p3,@p4).
            Where.Add("D.WSS_Case In (" & String.Join(",", Names) & ")")
            Return Me
        End Function
        ''' <summary>The delivery is in one of the states St.</summary>
        Public Function Status(ParamArray St() As t_DS_Item_Income_Status.enDII_Status) As DII_Query
            Dim Names As New List(Of String)
            For Each x In St
                Names.Add("@p" & Values.Count)
                Values.Add(CInt(x))
            Next
            Where.Add("D.DII_Status In (" & String.Join(",", Names) & ")")
            Return Me
        End Function
        ''' <summary>
        ''' Every word of Filter (split on blanks) is found in the supplier, lot number, item code,
        ''' name, specification or drawing number, or equals the delivery's ID.
        ''' </summary>
        Public Function Filter(Text As String) As DII_Query
            ' Splits on the ASCII space and the full-width ideographic space and drops empty
            ' parts, so Nothing or blank text adds no condition.
            For Each W In DC.NotNull(Text).Split(New Char() {" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim N As String = "@p" & Values.Count
                ' One parameter, wrapped in %, serves all six Like tests for this word.
                Values.Add("%" & W & "%")
                Dim C As String = "(D.Supplier_Name Like " & N & " Or D.DII_LotNo Like " & N & " Or Item.Item Like " & N &
                                  " Or Item.Item_Name Like " & N & " Or Item.Item_Spec2 Like " & N & " Or Item.Item_DrawNo Like " & N
                Dim ID As Long
                ' A word that parses as a whole number also matches the delivery ID exactly, with
                ' its own parameter. Example: "bolt 123" adds two conditions joined by And; the
                ' second matches Like %123% or D.DII_ID=123.
                If Long.TryParse(W, ID) Then
                    C &= " Or D.DII_ID=@p" & Values.Count
                    Values.Add(ID)
                End If
                Where.Add(C & ")")
            Next
            Return Me
        End Function
        ''' <summary>The date column Col lies from Start (included) to Before (excluded).</summary>
        Public Function Dates(Col As String, Start As Date, Before As Date) As DII_Query
            ' The column name is written into the SQL as given, while both dates become
            ' parameters.
            Return Add(Col & ">={0} And " & Col & "<{1}", Start, Before)
        End Function
        Private Function Where_Text() As String
            ' Works on a copy, so the deleted-row condition is added at each call without changing
            ' Where. List and Boxes can therefore both be called on one query.
            Dim L As New List(Of String)(Where)
            L.Insert(0, "IsNull(D.Deleted,0)=0")
            Return " Where " & String.Join(" And ", L)
        End Function
        ''' <summary>The deliveries, newest first.</summary>
        Public Function List() As DataTable
            ' Values are passed in the order they were added, which matches the @p numbers in the
            ' text.
            Return ERP_Sql.PTable(Sql_DII_List & Where_Text() & " Order By D.DII_Date Desc, D.DII_ID Desc", Values.ToArray)
        End Function
        ''' <summary>The boxes of the deliveries not yet put in stock, by delivery and label number.</summary>
        Public Function Boxes() As DataTable
            ' The box query joins D, so every condition on D applies to the boxes too, and only
            ' boxes not yet in stock are listed.
            Return ERP_Sql.PTable(Sql_DIII_List & Where_Text() & " And IsNull(DI.WarehouseIn,0)=0 Order By D.DII_ID, DI.No", Values.ToArray)
        End Function
    End Class

    ''' <summary>
    ''' Columns of a delivery list: the item, where it goes, who sends it, the quantities, and
    ''' one flag per step (返工 rework asked, 报检 accepted for inspection, 检验 inspected, 评审 NG
    ''' reviewed, 交付 handed to the warehouse, 完全交付 all of it in stock, 记账 booked), and the
    ''' shipping note (manifest) with the hours the carrier needs, has used and has left.
    ''' </summary>
    Private Const Sql_DII_List As String =
        "Select D.DII_ID, D.DII_Date As 日期, D.Item_ID, Company.Company_Chinese_Name As 公司, Bu.Bu_Name As 车间, D.Supplier_ID, " &
        "D.Supplier_Name As 供应商, Item.Item_DrawNo As 图号, Item.Item_Name As 名称, Item.Item_Spec2 As 规格, Item_Version.Item_Version As 版本, " &
        "D.DII_Qty As 数量, D.DII_Unit As 单位, D.DII_Package_Qty As 包装数量, D.DII_Package_Qty As 件数, D.DII_LotNo As 批次, HR.HR_Name As 录入, D.DII_Remark As 备注, " &
        "D.DII_Rework_Require As 返工, D.DII_Logis_Accept As 报检, D.Income_Check_Report_Commited As 检验, D.Tech_NGReview_Done As 评审, " &
        "D.Logis_Warehouse_Accept_Commited As 交付, D.Logis_Warehouse_All_Sent As 完全交付, D.Warehouse_Accounted As 记账, " &
        "D.DII_Status As 过程状态, D.WSS_Case As 来源, D.DII_Date As 发出日期, D.DII_Logis_Accept_Date As 接收日期, D.DSIM_ID, D.Bu_ID, D.IV_ID, " &
        "M.Supplier_Contact As 供方联系人, M.Supplier_Contact_Tel As 供方联系电话, M.DSIM_No As 发货单号, M.Logis_Send_Time As 发货时间, " &
        "M.Logis_Hours As 需用时, DateDiff(hour, M.Logis_Send_Time, GetDate()) As 已用时, M.Logis_Hours - DateDiff(hour, M.Logis_Send_Time, GetDate()) As 剩余时, " &
        "M.Logis_Company As 物流公司, M.Logis_No As 物流号, M.Logis_Contact As 物流联系人, M.Logis_Tel As 物流联系电话 " &
        "From DS_Item_Income As D Left Join Item On Item.Item_ID=D.Item_ID Left Join Item_Version On Item_Version.IV_ID=D.IV_ID " &
        "Left Join DS_Item_Income_Manifest As M On M.DSIM_ID=D.DSIM_ID " &
        "Left Join Company On Company.Company_ID=D.Company_ID Left Join Bu On Bu.Bu_ID=D.Bu_ID Left Join HR On HR.HR_ID=D.DII_Commited_By_Who"

    ''' <summary>Columns of a box list: the box (标签 its label text), its delivery and item, and 装载 / 入库.</summary>
    Private Const Sql_DIII_List As String =
        "Select DI.DIII_ID, DI.DII_ID, D.Supplier_ID, DI.SMT_ID, DI.SMM_ID, DI.SMLI_ID, DI.Code As 标签, DI.Item_ID, Item.Item_DrawNo As 图号, " &
        "Item.Item_Name As 名称, Item.Item_Spec2 As 规格, Item_Version.Item_Version As 版本, D.Supplier_Name As 供应商, DI.No, DI.Box_Name As 包装, " &
        "DI.Box_Qty As 数量, DI.ManuLot As 生产批次, DI.Bu_ID, DI.DIIS As 装载, DI.WarehouseIn As 入库 " &
        "From DS_Item_Income_Item As DI Inner Join DS_Item_Income As D On D.DII_ID=DI.DII_ID " &
        "Left Join Item On Item.Item_ID=DI.Item_ID Left Join Item_Version On Item_Version.IV_ID=DI.IV_ID"

    ''' <summary>Goods from a supplier; 外部物品进货到库 too, which frmExe_Logistics lists under its supplier filter.</summary>
    Private Shared ReadOnly Cases_Supplier() As t_DS_Item_Income_Case.enWSS_Case = {
        t_DS_Item_Income_Case.enWSS_Case.Supplier, t_DS_Item_Income_Case.enWSS_Case.外部物品进货到库,
        t_DS_Item_Income_Case.enWSS_Case.供应商直接送货到车间配件站,
        t_DS_Item_Income_Case.enWSS_Case.供应商未发货至接货处, t_DS_Item_Income_Case.enWSS_Case.维修配件自行采购入库,
        t_DS_Item_Income_Case.enWSS_Case.采购_非订单物料_}
    ''' <summary>
    ''' In_Title also uses this list, for title 5. 转厂 is in it but is caught there first by the
    ''' supplier test.
    ''' </summary>
    Private Shared ReadOnly Cases_Inner() As t_DS_Item_Income_Case.enWSS_Case = {
        t_DS_Item_Income_Case.enWSS_Case.Inner, t_DS_Item_Income_Case.enWSS_Case.发出自制配件到加工暂存,
        t_DS_Item_Income_Case.enWSS_Case.物品内部调拨_发起车间, t_DS_Item_Income_Case.enWSS_Case.物品内部调拨到货,
        t_DS_Item_Income_Case.enWSS_Case.转厂}
    ''' <summary>
    ''' Used by the bought-goods put-away lists. Unlike Cases_Supplier, it also holds 物流其他来料 and
    ''' 员工工装物品.
    ''' </summary>
    Private Shared ReadOnly Cases_Income() As t_DS_Item_Income_Case.enWSS_Case = {
        t_DS_Item_Income_Case.enWSS_Case.Supplier, t_DS_Item_Income_Case.enWSS_Case.供应商直接送货到车间配件站,
        t_DS_Item_Income_Case.enWSS_Case.供应商未发货至接货处, t_DS_Item_Income_Case.enWSS_Case.维修配件自行采购入库,
        t_DS_Item_Income_Case.enWSS_Case.采购_非订单物料_, t_DS_Item_Income_Case.enWSS_Case.外部物品进货到库,
        t_DS_Item_Income_Case.enWSS_Case.物流其他来料, t_DS_Item_Income_Case.enWSS_Case.员工工装物品}
    ''' <summary>
    ''' Deliveries of these cases start at 待入库 when registered and are booked in under title 4.
    ''' </summary>
    Private Shared ReadOnly Cases_Return() As t_DS_Item_Income_Case.enWSS_Case = {
        t_DS_Item_Income_Case.enWSS_Case.生产线退回, t_DS_Item_Income_Case.enWSS_Case.装配线返回未用完数量,
        t_DS_Item_Income_Case.enWSS_Case.辅料返回数量, t_DS_Item_Income_Case.enWSS_Case.领料仓库发起}
    ''' <summary>
    ''' Only the rework put-away lists use this list.
    ''' </summary>
    Private Shared ReadOnly Cases_Rework() As t_DS_Item_Income_Case.enWSS_Case = {
        t_DS_Item_Income_Case.enWSS_Case.Rework, t_DS_Item_Income_Case.enWSS_Case.ReworkedDone}

    ''' <summary>
    ''' Returns a fresh query on each call, so conditions added for one list never carry over to
    ''' another.
    ''' </summary>
    Private Shared Function Q() As DII_Query
        Return New DII_Query
    End Function
    ''' <summary>A step done in the last three months (the default period of the screens).</summary>
    Private Shared Function Recent(Col As String) As String
        ' Measured by the database server's clock through GetDate, not by the client's.
        Return Col & ">=DateAdd(month,-3,GetDate())"
    End Function
    Private Shared Function ToWarehouse() As DII_Query
        ' A delivery already all in stock is left out, even if its status still reads 待入库 or 部分入库.
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待入库, t_DS_Item_Income_Status.enDII_Status.部分入库).Add("IsNull(D.Logis_Warehouse_All_Sent,0)=0")
    End Function

    ''' <summary>The delivery row with its item, for display (deleted or not).</summary>
    Public Shared Function dtGetDII(DII_ID As Long) As DataTable
        ' Bypasses DII_Query, so deleted deliveries are included.
        Return ERP_Sql.PTable(Sql_DII_List & " Where D.DII_ID=@p0", DII_ID)
    End Function
    ''' <summary>The delivery row, if it is not deleted.</summary>
    Public Shared Function dtGetProcessingDII(DII_ID As Long) As DataTable
        ' Goes through DII_Query, so a deleted delivery gives an empty table.
        Return Q.Add("D.DII_ID={0}", DII_ID).List
    End Function

    ''' <summary>Deliveries the supplier has sent that the receiving point has not accepted yet.</summary>
    Public Shared Function dtGetProcessingDII_SupplierOnWay() As DataTable
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.waitIncomeN).Add("IsNull(D.DII_Commited_BySupplier,0)=1 And IsNull(D.DII_Logis_Accept,0)=0").List
    End Function
    ''' <summary>Deliveries on the way for more than Days days since they were sent.</summary>
    Public Shared Function dtGetProcessingDII_SupplierOnWay_Expire(Days As Integer) As DataTable
        ' Days becomes a parameter inside DateAdd. Days = 3 keeps deliveries dated more than three
        ' days before the database's current time.
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.waitIncomeN).Add("IsNull(D.DII_Commited_BySupplier,0)=1 And IsNull(D.DII_Logis_Accept,0)=0").Add("D.DII_Date<DateAdd(day,-{0},GetDate())", Days).List
    End Function
    ''' <summary>Supplier deliveries accepted at the receiving point in the last seven days.</summary>
    Public Shared Function dtGetProcessingDII_SupplierOnWay_RecentAccept() As DataTable
        ' Filters only by case and acceptance time, not by status, so accepted deliveries appear
        ' whatever step they have reached.
        Return Q.Cases(Cases_Supplier).Add("IsNull(D.DII_Logis_Accept,0)=1 And D.DII_Logis_Accept_Time>=DateAdd(day,-7,GetDate())").List
    End Function

    ''' <summary>Deliveries waiting for incoming inspection.</summary>
    Public Shared Function dtGetProcessingDII_IQC() As DataTable
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验).List
    End Function
    ''' <summary>The delivery, if it waits for incoming inspection.</summary>
    Public Shared Function dtGetProcessingDII_IQC(DII_ID As Long) As DataTable
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验).Add("D.DII_ID={0}", DII_ID).List
    End Function
    ''' <summary>How many supplier deliveries wait for inspection longer than Days days since they were accepted.</summary>
    Public Shared Function dtGetProcessingDII_IQC_Supplier_OverDue(Days As Integer) As Integer
        ' Loads the whole list and returns its row count. Age is measured from the logistics
        ' acceptance time, not from the delivery date.
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验).Cases(Cases_Supplier).Add("D.DII_Logis_Accept_Time<DateAdd(day,-{0},GetDate())", Days).List.Rows.Count
    End Function
    ''' <summary>How many deliveries from units of the group wait for inspection longer than Days days.</summary>
    Public Shared Function dtGetProcessingDII_IQC_Inner_OverDue(Days As Integer) As Integer
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验).Cases(Cases_Inner).Add("D.DII_Logis_Accept_Time<DateAdd(day,-{0},GetDate())", Days).List.Rows.Count
    End Function
    ''' <summary>Deliveries inspected in the last three months.</summary>
    Public Shared Function dtGetProcessingDII_IQC_Done() As DataTable
        Return Q.Add("IsNull(D.Income_Check_Report_Commited,0)=1").Add(Recent("D.Income_Check_Report_Commited_Time")).List
    End Function

    ''' <summary>Rejected deliveries waiting for the NG review.</summary>
    Public Shared Function dtGetProcessingDII_Review() As DataTable
        ' No filter and no period: every non-deleted delivery in waitReview.
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.waitReview).List
    End Function
    ''' <summary>Supplier deliveries waiting for the NG review whose text matches Filter.</summary>
    Public Shared Function dtGetProcessingDII_Review_Supplier(Filter As String) As DataTable
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.waitReview).Cases(Cases_Supplier).Filter(Filter).List
    End Function
    ''' <summary>Deliveries of units of the group waiting for the NG review whose text matches Filter.</summary>
    Public Shared Function dtGetProcessingDII_Review_Inner(Filter As String) As DataTable
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.waitReview).Cases(Cases_Inner).Filter(Filter).List
    End Function
    ''' <summary>Deliveries NG-reviewed in the last three months.</summary>
    Public Shared Function dtGetProcessingDII_Review_Done() As DataTable
        Return Q.Add("IsNull(D.Tech_NGReview_Done,0)=1").Add(Recent("D.Tech_NGReview_Done_Time")).List
    End Function

    ''' <summary>Deliveries being reworked.</summary>
    Public Shared Function dtGetProcessingDII_Reworking() As DataTable
        Return Q.Status(t_DS_Item_Income_Status.enDII_Status.DII_Rework).List
    End Function
    ''' <summary>Deliveries reworked in the last three months.</summary>
    Public Shared Function dtGetProcessingDII_Rework_Done() As DataTable
        Return Q.Add("IsNull(D.DII_Reworked,0)=1").Add(Recent("D.DII_Reworked_Done_Time")).List
    End Function

    ''' <summary>Goods sent out for processing (外加工, case Outer) not yet done.</summary>
    Public Shared Function dtGetProcessingDII_Outer() As DataTable
        ' The case list is written inline as a one-element array and goes through the same Cases
        ' method.
        Return Q.Cases({t_DS_Item_Income_Case.enWSS_Case.Outer}).Add("IsNull(D.Outer_Done,0)=0").List
    End Function
    ''' <summary>Goods sent out for processing done in the last three months.</summary>
    Public Shared Function dtGetProcessingDII_Outer_Done() As DataTable
        Return Q.Cases({t_DS_Item_Income_Case.enWSS_Case.Outer}).Add("IsNull(D.Outer_Done,0)=1").Add(Recent("D.Outer_Done_Time")).List
    End Function

    ''' <summary>Supplier deliveries in process (not all in stock) whose text matches Filter.</summary>
    Public Shared Function dtGetProcessingDII_Supplier(Filter As String) As DataTable
        ' In process here means not all in stock, whatever the status.
        Return Q.Cases(Cases_Supplier).Add("IsNull(D.Logis_Warehouse_All_Sent,0)=0").Filter(Filter).List
    End Function
    ''' <summary>Deliveries of units of the group in process whose text matches Filter.</summary>
    Public Shared Function dtGetProcessingDII_Inner(Filter As String) As DataTable
        Return Q.Cases(Cases_Inner).Add("IsNull(D.Logis_Warehouse_All_Sent,0)=0").Filter(Filter).List
    End Function
    ''' <summary>Own semi-finished parts sent for processing (发出自制配件到加工暂存), in process, matching Filter.</summary>
    Public Shared Function dtGetProcessingDII_Half_Product(Filter As String) As DataTable
        Return Q.Cases({t_DS_Item_Income_Case.enWSS_Case.发出自制配件到加工暂存}).Add("IsNull(D.Logis_Warehouse_All_Sent,0)=0").Filter(Filter).List
    End Function

    ''' <summary>Deliveries waiting to be put in stock (待入库 / 部分入库).</summary>
    Public Shared Function dtGetProcessingDII_ToWarehouse() As DataTable
        Return ToWarehouse.List
    End Function
    ''' <summary>Their boxes not in stock yet.</summary>
    Public Shared Function dtGetProcessingDII_ToWarehouse_Boxes() As DataTable
        Return ToWarehouse.Boxes
    End Function
    Public Shared Function dtGetProcessingDII_ToWarehouse_Supplier() As DataTable
        Return ToWarehouse.Cases(Cases_Supplier).List
    End Function
    Public Shared Function dtGetProcessingDII_ToWarehouse_Inner() As DataTable
        Return ToWarehouse.Cases(Cases_Inner).List
    End Function
    ''' <summary>Bought goods waiting to be put in stock.</summary>
    Public Shared Function dtGetProcessingDII_ToWarehouse_Income() As DataTable
        Return ToWarehouse.Cases(Cases_Income).List
    End Function
    Public Shared Function dtGetProcessingDII_ToWarehouse_Income_Boxes() As DataTable
        Return ToWarehouse.Cases(Cases_Income).Boxes
    End Function
    ''' <summary>Goods made by units of the group waiting to be put in stock.</summary>
    Public Shared Function dtGetProcessingDII_ToWarehouse_ManuIn() As DataTable
        Return ToWarehouse.Cases(Cases_Inner).List
    End Function
    Public Shared Function dtGetProcessingDII_ToWarehouse_ManuIn_Boxes() As DataTable
        Return ToWarehouse.Cases(Cases_Inner).Boxes
    End Function
    ''' <summary>Goods returned from the production lines waiting to be put back in stock.</summary>
    Public Shared Function dtGetProcessingDII_ToWarehouse_Return() As DataTable
        Return ToWarehouse.Cases(Cases_Return).List
    End Function
    Public Shared Function dtGetProcessingDII_ToWarehouse_Return_Boxes() As DataTable
        Return ToWarehouse.Cases(Cases_Return).Boxes
    End Function
    ''' <summary>Repaired goods waiting to be put back in stock.</summary>
    Public Shared Function dtGetProcessingDII_ToWarehouse_Rework() As DataTable
        Return ToWarehouse.Cases(Cases_Rework).List
    End Function
    Public Shared Function dtGetProcessingDII_ToWarehouse_Rework_Boxes() As DataTable
        Return ToWarehouse.Cases(Cases_Rework).Boxes
    End Function

    ''' <summary>Moves the listed deliveries to status St in one transaction.</summary>
    Public Shared Sub op_Commit_To_Change_Next_ToDo(DII_IDs As List(Of Long), St As t_DS_Item_Income_Status.enDII_Status)
        ' Nothing or an empty list returns before any transaction is opened.
        If DII_IDs Is Nothing OrElse DII_IDs.Count = 0 Then Exit Sub
        Dim mop As New Op(0, "op_Commit_To_Change_Next_ToDo", False, False, "")
        Try
            For Each ID In DII_IDs
                Dim D As New t_DS_Item_Income(mop, ID)
                ' An ID without a record is skipped rather than failing the batch.
                If D.IDValue <= 0 Then Continue For
                ' The status is set without checking the current one, so any step can be reached
                ' from any other.
                D.DII_Status = St
                D.Update_DirtyCols(mop)
            Next
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            ' Any failure undoes the whole batch through AfterFail, and the exception is rethrown.
            Throw
        End Try
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_DS_Item_Income
        ''' <summary>
        ''' Must stay in step with mCols. Values count up implicitly from 0, so inserting a member
        ''' shifts every later one, and GetColName would then return a different column.
        ''' </summary>
        e_DII_ID = 0
        e_Bu_ID
        e_Company_ID
        e_Supplier_ID
        e_Supplier_Name
        e_Item_ID
        e_IV_ID
        e_SML_ID
        e_DSIM_ID
        e_WSS_Case
        e_DII_Status
        e_DIS_ID
        e_DII_Date
        e_DII_LotNo
        e_DII_Unit
        e_DII_Qty
        e_DII_SingleQty
        e_DII_Package_Qty
        e_Discrete_Qty
        e_DII_Remark
        e_IBS_ID
        e_IBS_N1
        e_IBS_N2
        e_IBS_N3
        e_IBS_Total_Qty
        e_DII_Commited_BySupplier
        e_DII_Commited_By_Who
        e_DII_Warehouse_Manager
        e_DII_Logis_Accept
        e_DII_Logis_Accept_By_Who
        e_DII_Logis_Accept_By_Who_Name
        e_DII_Logis_Accept_Date
        e_DII_Logis_Accept_Time
        e_Income_Check_Man_HR_ID
        e_Income_Check_Man_HR_Name
        e_Income_Check_Report_Commited
        e_Income_Check_Report_Commited_By_Who
        e_Income_Check_Report_Commited_By_Who_Name
        e_Income_Check_Report_Commited_Time
        e_Income_Check_Report_Commited_Remark
        e_Income_Check_Report_Done_Time
        e_Income_Check_Report_Sample_Qty
        e_Income_Check_Result_Good
        e_Income_Check_Result_Good_Description
        e_Tech_NGReview_Need
        e_Tech_NGReview_Done
        e_Tech_NGReview_Done_By_Who
        e_Tech_NGReview_Done_By_Who_Name
        e_Tech_NGReview_Done_Time
        e_Tech_NGReview_Done_OP_Time
        e_Tech_NGReview_NG_Handle_Way
        e_Tech_NGReview_NG_Handle_Way_Description
        e_Tech_NGReview_Remark
        e_DII_Rework_Require
        e_DII_Reworked
        e_DII_Reworked_Done_Time
        e_Outer_Done
        e_Outer_Done_Time
        e_Logis_Warehouse_Accept_Commited
        e_Logis_Warehouse_Accept_Commited_By_Who
        e_Logis_Warehouse_Accept_Commited_By_Who_Name
        e_Logis_Warehouse_Accept_Commited_Time
        e_Logis_Warehouse_Accept_Qty
        e_Logis_Warehouse_Accept_Remark
        e_Logis_Warehouse_Accept_Time
        e_Logis_Warehouse_Accept_W_Man_HR_ID
        e_Logis_Warehouse_Accept_W_Man_HR_Name
        e_Logis_Warehouse_All_Sent
        e_Warehouse_Accounted
        e_Deleted
        e_Deleted_By_Who
        ''' <summary>
        ''' The last member, 71, gives 72 members in all: the same count as mCols and the c_
        ''' constants.
        ''' </summary>
        e_Deleted_Time
    End Enum
#End Region

    ''' <summary>The role a user of the incoming-goods windows works in (Tag of the role buttons).</summary>
    Public Enum Logis_Role
        ''' <summary>
        ''' 物流 shares the value 1 with Logistics, so a Select Case on either name matches both.
        ''' </summary>
        Logistics = 1
        物流 = 1
        IQC = 2
        ''' <summary>
        ''' 收货员 equals Receiver (3), and For_Role treats Receiver and SHBWH alike.
        ''' </summary>
        Receiver = 3
        收货员 = 3
        ''' <summary>
        ''' Sender has no alias; 供应商 follows it with 5, and For_Role adds the supplier-committed
        ''' condition for it.
        ''' </summary>
        Sender = 4
        供应商 = 5
        ''' <summary>
        ''' SHBWH (6) gets the same put-away query as Receiver in For_Role.
        ''' </summary>
        SHBWH = 6
    End Enum
End Class
