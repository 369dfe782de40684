Imports DataControl

''' <summary>
''' Table: Account_Delivery (t_Account_Delivery). A delivery (logistics service): goods a unit
''' sends to a customer facility or outside warehouse, with its carrier, dates and fee. The out
''' sheets it carries are its Account_Delivery_Sheet rows; Done/Part_Done tell whether all or some
''' of them have arrived.
''' </summary>
Public Class t_Account_Delivery
    Inherits BaseTable

    ''' <summary>
    ''' Fields as the delivery editor binds them (Add_ControlPair); each value is an index into Cols, so
    ''' the order must stay that of mCols (Delivery_Track_NO is TrackNo, Sender_Bu is Bu_ID, Arrive is
    ''' Arrive_Date, Awarehouse_ID is AW_ID, and so on).
    ''' </summary>
    Public Enum en_Account_Delivery
        e_Delivery_ID
        Delivery_Track_NO
        Delivery_Date
        Shiping_Date
        LoadTime
        Sender_Company
        Sender_Bu
        IsMixedCompanyService
        Sender_Remark
        IsAbroad
        f_Mass
        f_IsReplenishment
        Delivery_Type
        Logistics_Company
        DC_NO
        ETA
        f_CheckNo
        Contract_No
        F_Driver
        F_DriverTel
        f_LicencePlateNo
        f_TruckLeft
        Delivery_Remark
        Customer_Facility_Address
        IsMixedCustomer
        Receiver_Remark
        Awarehouse_Receive_T_F
        Awarehouse_ID
        f_Editor
        FeeMethod
        Fee
        Arrive
        e_CF_ID
        e_Done
        e_Part_Done
        e_Ac_Book_ID
        e_Ac_Title_ID
        e_SID
        e_IsReturn
        e_IsBackUp
        e_EditorName
        e_Insert_Time
        e_Arrive_Ac_Book_ID
        e_Arrive_Inventory_Type
    End Enum

    Public Const c_Delivery_ID As String = "Delivery_ID"
    Public Const c_TrackNo As String = "TrackNo"
    Public Const c_Delivery_Date As String = "Delivery_Date"
    Public Const c_Shiping_Date As String = "Shiping_Date"
    Public Const c_LoadTime As String = "LoadTime"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_MixedCompany As String = "MixedCompany"
    Public Const c_Sender_Remark As String = "Sender_Remark"
    Public Const c_Abroad As String = "Abroad"
    Public Const c_Mass As String = "Mass"
    Public Const c_IsReplenishment As String = "IsReplenishment"
    Public Const c_DT_ID As String = "DT_ID"
    Public Const c_LC_ID As String = "LC_ID"
    Public Const c_Dc_No As String = "Dc_No"
    Public Const c_ETA As String = "ETA"
    Public Const c_CheckNo As String = "CheckNo"
    Public Const c_Contract_No As String = "Contract_No"
    Public Const c_Driver As String = "Driver"
    Public Const c_DriverTel As String = "DriverTel"
    Public Const c_LicencePlateNo As String = "LicencePlateNo"
    Public Const c_TruckLeft As String = "TruckLeft"
    Public Const c_Delivery_Remark As String = "Delivery_Remark"
    Public Const c_CF_Address As String = "CF_Address"
    Public Const c_MixedCF As String = "MixedCF"
    Public Const c_Receiver_Remark As String = "Receiver_Remark"
    Public Const c_AWarehouse As String = "AWarehouse"
    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_Editor As String = "Editor"
    Public Const c_FeeMethod As String = "FeeMethod"
    Public Const c_Fee As String = "Fee"
    Public Const c_Arrive_Date As String = "Arrive_Date"
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_Done As String = "Done"
    Public Const c_Part_Done As String = "Part_Done"
    Public Const c_Ac_Book_ID As String = "Ac_Book_ID"
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_SID As String = "SID"
    Public Const c_IsReturn As String = "IsReturn"
    Public Const c_IsBackUp As String = "IsBackUp"
    Public Const c_EditorName As String = "EditorName"
    Public Const c_Insert_Time As String = "Insert_Time"
    Public Const c_Arrive_Ac_Book_ID As String = "Arrive_Ac_Book_ID"
    Public Const c_Arrive_Inventory_Type As String = "Arrive_Inventory_Type"

    Public Const cl_Field As String = "Delivery_ID,TrackNo,Delivery_Date,Shiping_Date,LoadTime,Company_ID,Bu_ID,MixedCompany,Sender_Remark,Abroad,Mass,IsReplenishment,DT_ID,LC_ID,Dc_No,ETA,CheckNo,Contract_No,Driver,DriverTel,LicencePlateNo,TruckLeft,Delivery_Remark,CF_Address,MixedCF,Receiver_Remark,AWarehouse,AW_ID,Editor,FeeMethod,Fee,Arrive_Date,CF_ID,Done,Part_Done,Ac_Book_ID,Ac_Title_ID,SID,IsReturn,IsBackUp,EditorName,Insert_Time,Arrive_Ac_Book_ID,Arrive_Inventory_Type"
    Public Const cl_Field_C As String = "Delivery_ID,TrackNo,Delivery_Date,Shiping_Date,LoadTime,Company_ID,Bu_ID,MixedCompany,Sender_Remark,Abroad,Mass,IsReplenishment,DT_ID,LC_ID,Dc_No,ETA,CheckNo,Contract_No,Driver,DriverTel,LicencePlateNo,TruckLeft,Delivery_Remark,CF_Address,MixedCF,Receiver_Remark,AWarehouse,AW_ID,Editor,FeeMethod,Fee,Arrive_Date,CF_ID,Done,Part_Done,Ac_Book_ID,Ac_Title_ID,SID,IsReturn,IsBackUp,EditorName,Insert_Time,Arrive_Ac_Book_ID,Arrive_Inventory_Type"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Account_Delivery"

    Private Shared ReadOnly mIDCol As String = c_Delivery_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "delivery_id", "trackno", "delivery_date", "shiping_date", "loadtime", "company_id", "bu_id", "mixedcompany", "sender_remark", "abroad", "mass", "isreplenishment", "dt_id", "lc_id", "dc_no", "eta", "checkno", "contract_no", "driver", "drivertel", "licenceplateno", "truckleft", "delivery_remark", "cf_address", "mixedcf", "receiver_remark", "awarehouse", "aw_id", "editor", "feemethod", "fee", "arrive_date", "cf_id", "done", "part_done", "ac_book_id", "ac_title_id", "sid", "isreturn", "isbackup", "editorname", "insert_time", "arrive_ac_book_id", "arrive_inventory_type"
        })

#Region "3.Field lists"
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return "Fee"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return "Fee"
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
            Return "Fee"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "Fee"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "Delivery_ID,TrackNo,Delivery_Date,Shiping_Date,LoadTime,Company_ID,Bu_ID,MixedCompany,Sender_Remark,Abroad,Mass,IsReplenishment,DT_ID,LC_ID,Dc_No,ETA,CheckNo,Contract_No,Driver,DriverTel,LicencePlateNo,TruckLeft,Delivery_Remark,CF_Address,MixedCF,Receiver_Remark,AWarehouse,AW_ID,Editor,FeeMethod,Fee,Arrive_Date,CF_ID,Done,Part_Done,Ac_Book_ID,Ac_Title_ID,SID,IsReturn,IsBackUp,EditorName,Insert_Time,Arrive_Ac_Book_ID,Arrive_Inventory_Type"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "Delivery_ID,TrackNo,Delivery_Date,Shiping_Date,LoadTime,Company_ID,Bu_ID,MixedCompany,Sender_Remark,Abroad,Mass,IsReplenishment,DT_ID,LC_ID,Dc_No,ETA,CheckNo,Contract_No,Driver,DriverTel,LicencePlateNo,TruckLeft,Delivery_Remark,CF_Address,MixedCF,Receiver_Remark,AWarehouse,AW_ID,Editor,FeeMethod,Fee,Arrive_Date,CF_ID,Done,Part_Done,Ac_Book_ID,Ac_Title_ID,SID,IsReturn,IsBackUp,EditorName,Insert_Time,Arrive_Ac_Book_ID,Arrive_Inventory_Type"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Account_Delivery.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Account_Delivery"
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

    Public Function GetColName(index As en_Account_Delivery) As String
        Return Cols(index)
    End Function

    Public Property f_Delivery_ID() As Long
        Get
            Return GetValue(c_Delivery_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Delivery_ID, Value)
            NewDirtyCol(c_Delivery_ID)
        End Set
    End Property
    Public Property f_TrackNo() As String
        Get
            Return GetValue(c_TrackNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_TrackNo, Value)
            NewDirtyCol(c_TrackNo)
        End Set
    End Property
    Public Property f_Delivery_Date() As Date
        Get
            Return GetValue(c_Delivery_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Delivery_Date, Value)
            NewDirtyCol(c_Delivery_Date)
        End Set
    End Property
    Public Property f_Shiping_Date() As Date
        Get
            Return GetValue(c_Shiping_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Shiping_Date, Value)
            NewDirtyCol(c_Shiping_Date)
        End Set
    End Property
    Public Property f_LoadTime() As Date
        Get
            Return GetValue(c_LoadTime)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_LoadTime, Value)
            NewDirtyCol(c_LoadTime)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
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
    Public Property f_MixedCompany() As Boolean
        Get
            Return GetValue(c_MixedCompany)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_MixedCompany, Value)
            NewDirtyCol(c_MixedCompany)
        End Set
    End Property
    Public Property f_Sender_Remark() As String
        Get
            Return GetValue(c_Sender_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Sender_Remark, Value)
            NewDirtyCol(c_Sender_Remark)
        End Set
    End Property
    Public Property f_Abroad() As Boolean
        Get
            Return GetValue(c_Abroad)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Abroad, Value)
            NewDirtyCol(c_Abroad)
        End Set
    End Property
    Public Property f_Mass() As Boolean
        Get
            Return GetValue(c_Mass)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Mass, Value)
            NewDirtyCol(c_Mass)
        End Set
    End Property
    Public Property f_IsReplenishment() As Boolean
        Get
            Return GetValue(c_IsReplenishment)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsReplenishment, Value)
            NewDirtyCol(c_IsReplenishment)
        End Set
    End Property
    Public Property f_DT_ID() As Integer
        Get
            Return GetValue(c_DT_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_DT_ID, Value)
            NewDirtyCol(c_DT_ID)
        End Set
    End Property
    Public Property f_LC_ID() As Integer
        Get
            Return GetValue(c_LC_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_LC_ID, Value)
            NewDirtyCol(c_LC_ID)
        End Set
    End Property
    Public Property f_Dc_No() As String
        Get
            Return GetValue(c_Dc_No)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Dc_No, Value)
            NewDirtyCol(c_Dc_No)
        End Set
    End Property
    Public Property f_ETA() As Integer
        Get
            Return GetValue(c_ETA)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_ETA, Value)
            NewDirtyCol(c_ETA)
        End Set
    End Property
    Public Property f_CheckNo() As String
        Get
            Return GetValue(c_CheckNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CheckNo, Value)
            NewDirtyCol(c_CheckNo)
        End Set
    End Property
    Public Property f_Contract_No() As String
        Get
            Return GetValue(c_Contract_No)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Contract_No, Value)
            NewDirtyCol(c_Contract_No)
        End Set
    End Property
    Public Property f_Driver() As String
        Get
            Return GetValue(c_Driver)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Driver, Value)
            NewDirtyCol(c_Driver)
        End Set
    End Property
    Public Property f_DriverTel() As String
        Get
            Return GetValue(c_DriverTel)
        End Get
        Set(ByVal Value As String)
            SetValue(c_DriverTel, Value)
            NewDirtyCol(c_DriverTel)
        End Set
    End Property
    Public Property f_LicencePlateNo() As String
        Get
            Return GetValue(c_LicencePlateNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_LicencePlateNo, Value)
            NewDirtyCol(c_LicencePlateNo)
        End Set
    End Property
    Public Property f_TruckLeft() As Boolean
        Get
            Return GetValue(c_TruckLeft)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_TruckLeft, Value)
            NewDirtyCol(c_TruckLeft)
        End Set
    End Property
    Public Property f_Delivery_Remark() As String
        Get
            Return GetValue(c_Delivery_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Delivery_Remark, Value)
            NewDirtyCol(c_Delivery_Remark)
        End Set
    End Property
    Public Property f_CF_Address() As String
        Get
            Return GetValue(c_CF_Address)
        End Get
        Set(ByVal Value As String)
            SetValue(c_CF_Address, Value)
            NewDirtyCol(c_CF_Address)
        End Set
    End Property
    Public Property f_MixedCF() As Boolean
        Get
            Return GetValue(c_MixedCF)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_MixedCF, Value)
            NewDirtyCol(c_MixedCF)
        End Set
    End Property
    Public Property f_Receiver_Remark() As String
        Get
            Return GetValue(c_Receiver_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Receiver_Remark, Value)
            NewDirtyCol(c_Receiver_Remark)
        End Set
    End Property
    Public Property f_AWarehouse() As Boolean
        Get
            Return GetValue(c_AWarehouse)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_AWarehouse, Value)
            NewDirtyCol(c_AWarehouse)
        End Set
    End Property
    Public Property f_AW_ID() As Integer
        Get
            Return GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
        End Set
    End Property
    Public Property f_Editor() As Integer
        Get
            Return GetValue(c_Editor)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Editor, Value)
            NewDirtyCol(c_Editor)
        End Set
    End Property
    Public Property f_FeeMethod() As String
        Get
            Return GetValue(c_FeeMethod)
        End Get
        Set(ByVal Value As String)
            SetValue(c_FeeMethod, Value)
            NewDirtyCol(c_FeeMethod)
        End Set
    End Property
    Public Property f_Fee() As Decimal
        Get
            Return GetValue(c_Fee)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Fee, Value)
            NewDirtyCol(c_Fee)
        End Set
    End Property
    Public Property f_Arrive_Date() As Date
        Get
            Return GetValue(c_Arrive_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Arrive_Date, Value)
            NewDirtyCol(c_Arrive_Date)
        End Set
    End Property
    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_ID, Value)
            NewDirtyCol(c_CF_ID)
        End Set
    End Property
    Public Property f_Done() As Boolean
        Get
            Return GetValue(c_Done)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Done, Value)
            NewDirtyCol(c_Done)
        End Set
    End Property
    Public Property f_Part_Done() As Boolean
        Get
            Return GetValue(c_Part_Done)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Part_Done, Value)
            NewDirtyCol(c_Part_Done)
        End Set
    End Property
    Public Property f_Ac_Book_ID() As Integer
        Get
            Return GetValue(c_Ac_Book_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Book_ID, Value)
            NewDirtyCol(c_Ac_Book_ID)
        End Set
    End Property
    Public Property f_Ac_Title_ID() As Integer
        Get
            Return GetValue(c_Ac_Title_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Title_ID, Value)
            NewDirtyCol(c_Ac_Title_ID)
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
    Public Property f_IsReturn() As Boolean
        Get
            Return GetValue(c_IsReturn)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsReturn, Value)
            NewDirtyCol(c_IsReturn)
        End Set
    End Property
    Public Property f_IsBackUp() As Boolean
        Get
            Return GetValue(c_IsBackUp)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsBackUp, Value)
            NewDirtyCol(c_IsBackUp)
        End Set
    End Property
    Public Property f_EditorName() As String
        Get
            Return GetValue(c_EditorName)
        End Get
        Set(ByVal Value As String)
            SetValue(c_EditorName, Value)
            NewDirtyCol(c_EditorName)
        End Set
    End Property
    Public Property f_Insert_Time() As Date
        Get
            Return GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
        End Set
    End Property
    Public Property f_Arrive_Ac_Book_ID() As Integer
        Get
            Return GetValue(c_Arrive_Ac_Book_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Arrive_Ac_Book_ID, Value)
            NewDirtyCol(c_Arrive_Ac_Book_ID)
        End Set
    End Property
    Public Property f_Arrive_Inventory_Type() As Integer
        Get
            Return GetValue(c_Arrive_Inventory_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Arrive_Inventory_Type, Value)
            NewDirtyCol(c_Arrive_Inventory_Type)
        End Set
    End Property

#Region "9.Constructors"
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
        MyBase.Op = mop
    End Sub
#End Region

    Private _objCF_ID As t_Customer_Facility
    Private _objLC_ID As t_LC
    Private _objDT_ID As t_DT
    Private mSelected_ADS As List(Of t_Account_Delivery_Sheet)

    ''' <summary>
    ''' One control per field; a radio pair (a Boolean field needs two buttons) is kept apart.
    ''' </summary>
    Private Dic_Field_Control As New Dictionary(Of en_Account_Delivery, Control)
    Private Dic_Field_RadioButton As New Dictionary(Of en_Account_Delivery, Tuple(Of RadioButton, RadioButton))

#Region "Navigation"
    ''' <summary>
    ''' 对象:t_Customer_Facility;外键:f_CF_ID. The facility the goods go to, read when first asked
    ''' for (Nothing while CF_ID is not set).
    ''' </summary>
    Public Property objCF_ID As t_Customer_Facility
        Get
            If _objCF_ID Is Nothing OrElse _objCF_ID.IDValue <> f_CF_ID Then
                If f_CF_ID > 0 Then _objCF_ID = New t_Customer_Facility(CLng(f_CF_ID)) Else _objCF_ID = Nothing
            End If
            Return _objCF_ID
        End Get
        Set(ByVal value As t_Customer_Facility)
            _objCF_ID = value
        End Set
    End Property

    ''' <summary>
    ''' 对象:t_LC;外键:f_LC_ID. The logistics company (Nothing while LC_ID is not set).
    ''' </summary>
    Public ReadOnly Property objLC_ID As t_LC
        Get
            If _objLC_ID Is Nothing OrElse _objLC_ID.IDValue <> f_LC_ID Then
                If f_LC_ID > 0 Then _objLC_ID = New t_LC(CLng(f_LC_ID)) Else _objLC_ID = Nothing
            End If
            Return _objLC_ID
        End Get
    End Property

    ''' <summary>
    ''' 对象:t_DT;外键:f_DT_ID. The delivery type (Nothing while DT_ID is not set).
    ''' </summary>
    Public ReadOnly Property objDT_ID As t_DT
        Get
            If _objDT_ID Is Nothing OrElse _objDT_ID.IDValue <> f_DT_ID Then
                If f_DT_ID > 0 Then _objDT_ID = New t_DT(CLng(f_DT_ID)) Else _objDT_ID = Nothing
            End If
            Return _objDT_ID
        End Get
    End Property

    ''' <summary>
    ''' The sheets of this delivery a receipt in the sale office takes in (chosen on the sheet
    ''' form); Update_Done_PartDone reads the delivery's state from all of its sheets.
    ''' </summary>
    Public Property Selected_ADS As List(Of t_Account_Delivery_Sheet)
        Get
            If mSelected_ADS Is Nothing Then mSelected_ADS = New List(Of t_Account_Delivery_Sheet)
            Return mSelected_ADS
        End Get
        Set(ByVal value As List(Of t_Account_Delivery_Sheet))
            mSelected_ADS = value
        End Set
    End Property
#End Region

#Region "Sheets of the delivery"
    ''' <summary>
    ''' Every sheet (Account_Delivery_Sheet) of this delivery, in ADS_ID order; read through the
    ''' record's Op when it has one.
    ''' </summary>
    Public Function GetListOfAccount_Delivery_Sheet() As List(Of t_Account_Delivery_Sheet)
        Return Sheets_Where("Delivery_ID", New Object() {IDValue})
    End Function

    ''' <summary>
    ''' The sheets of this delivery sent to that facility, in ADS_ID order.
    ''' </summary>
    Public Function GetListOfAccount_Delivery_Sheet_By_CF_ID(ByVal CF_ID As Long) As List(Of t_Account_Delivery_Sheet)
        Return Sheets_Where("Delivery_ID,CF_ID", New Object() {IDValue, CF_ID})
    End Function

    Private Function Sheets_Where(ByVal Fields As String, ByVal Values() As Object) As List(Of t_Account_Delivery_Sheet)
        Dim Q As New t_Account_Delivery_Sheet()
        If MyBase.Op IsNot Nothing Then Q = New t_Account_Delivery_Sheet(MyBase.Op)
        Dim DT As DataTable = Q.SmartQuery("*", Fields, Values)
        Dim L As New List(Of t_Account_Delivery_Sheet)
        For Each R As DataRow In DT.Rows
            L.Add(New t_Account_Delivery_Sheet(R))
        Next
        L.Sort(Function(a, b) a.IDValue.CompareTo(b.IDValue))
        Return L
    End Function

    ''' <summary>
    ''' The first facility (lowest CF_ID) among this delivery's sheets that the outside warehouse
    ''' AW_ID serves (CF_AW); 0 when none of them goes there.
    ''' </summary>
    Public Function Get_First_CF(ByVal AW_ID As Integer) As Long
        Dim R As DataRow = PRow("Select Top 1 ADS.CF_ID From Account_Delivery_Sheet As ADS Inner Join CF_AW On CF_AW.CF_ID=ADS.CF_ID " &
                                "Where ADS.Delivery_ID=@p0 And CF_AW.AW_ID=@p1 Order By ADS.CF_ID", IDValue, AW_ID)
        If R Is Nothing Then Return 0
        Return CLng(DC.Isnull(R("CF_ID"), 0))
    End Function
#End Region

#Region "Content"
    ''' <summary>
    ''' The ledger lines of a list of sheets: for each sending book the lines whose SID is one of
    ''' its sheets, read from the book's ledger table (Bu_Ac.Ac_Table), whose lines carry their lot
    ''' status (Status_ID). Select is the column list (the ledger is "Ac", the sheet "ADS"); Group,
    ''' when not "", groups every book's part. The values it names (@p0, ...) are added to Values.
    ''' </summary>
    Private Shared Function Content_SQL(ByVal Sheets As List(Of t_Account_Delivery_Sheet), ByVal [Select] As String, ByVal Group As String, ByVal Values As List(Of Object)) As String
        Dim ByBook As New SortedDictionary(Of Integer, List(Of Long))
        For Each S As t_Account_Delivery_Sheet In Sheets
            If Not ByBook.ContainsKey(S.f_Ac_Book_ID) Then ByBook.Add(S.f_Ac_Book_ID, New List(Of Long))
            ByBook(S.f_Ac_Book_ID).Add(S.IDValue)
        Next
        Dim Parts As New List(Of String)
        For Each Book_ID As Integer In ByBook.Keys
            Dim R As DataRow = PRow("Select Ac_Table From Bu_Ac Where Ac_Book_ID=@p0", Book_ID)
            If R Is Nothing OrElse IsDBNull(R("Ac_Table")) Then Continue For
            Dim Tb As String = "[" & Replace(CStr(R("Ac_Table")), "]", "]]") & "]"
            Dim N As Integer = Values.Count
            Values.Add(Book_ID) : Values.AddRange(ByBook(Book_ID).Cast(Of Object))
            Parts.Add("Select " & [Select] & " From Account_Delivery_Sheet As ADS " &
                      "Inner Join " & Tb & " As Ac On Ac.SID=ADS.SID " &
                      "Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
                      "Left Join Bu On Bu.Bu_ID=Bu_Ac.Bu_ID " &
                      "Left Join PS_Version On PS_Version.PS_ID=Ac.PS_ID " &
                      "Left Join Product On Product.Product_ID=PS_Version.Product_ID " &
                      "Where ADS.Ac_Book_ID=@p" & N & " And ADS.ADS_ID In (" & String.Join(",", ByBook(Book_ID).Select(Function(x, i) "@p" & (N + 1 + i))) & ")" &
                      If(Group = "", "", " Group By " & Group))
        Next
        Return String.Join(vbCrLf & " Union All " & vbCrLf, Parts)
    End Function

    ''' <summary>
    ''' The goods of the sheets, one row per ledger line: sheet (ADS_ID, SID), title (科目), sending
    ''' unit (发货车间), date and number of the out sheet (出库日期, 出库单), product version (PS_ID,
    ''' 产品, 版本) and quantity (数量); in sending unit, date and sheet order. An empty list gives
    ''' an empty table of those columns.
    ''' </summary>
    Public Shared Function Delivery_get_Content_Account_Details(ByVal Sheets As List(Of t_Account_Delivery_Sheet)) As DataTable
        Const Cols As String = "ADS.ADS_ID, ADS.SID, ADS.Ac_Title_ID As 科目, Bu.Bu_Name As 发货车间, Ac.Ac_Date As 出库日期, " &
                               "Ac.Ac_RecordNo As 出库单, Ac.PS_ID, Product.Abb As 产品, PS_Version.PS_Version As 版本, Ac.Ac_Quantity As 数量"
        Dim V As New List(Of Object)
        Dim Sql As String = If(Sheets Is Nothing, "", Content_SQL(Sheets, Cols, "", V))
        If Sql = "" Then
            Return PTable("Select Top 0 0 As ADS_ID, 0 As SID, 0 As 科目, '' As 发货车间, GetDate() As 出库日期, '' As 出库单, 0 As PS_ID, " &
                          "'' As 产品, '' As 版本, 0.0 As 数量")
        End If
        Return PTable("Select * From (" & Sql & ") As X Order By 发货车间, 出库日期, SID, PS_ID", V.ToArray)
    End Function

    ''' <summary>
    ''' The goods of every sheet of this delivery (see the shared form).
    ''' </summary>
    Public Function Delivery_get_Content_Account_Details() As DataTable
        Return Delivery_get_Content_Account_Details(GetListOfAccount_Delivery_Sheet())
    End Function

    ''' <summary>
    ''' The goods the chosen sheets bring to facility CF_ID, one row per product version and lot
    ''' status: PS_ID, Status_ID, Qty. Sheets of other facilities are left out.
    ''' </summary>
    Public Shared Function Delivery_get_Content_Account_Details_By_Product(ByVal CF_ID As Integer, ByVal Sheets As List(Of t_Account_Delivery_Sheet)) As DataTable
        Dim Mine As New List(Of t_Account_Delivery_Sheet)
        If Sheets IsNot Nothing Then
            For Each S As t_Account_Delivery_Sheet In Sheets
                If S.f_CF_ID = CF_ID Then Mine.Add(S)
            Next
        End If
        Dim V As New List(Of Object)
        Dim Sql As String = Content_SQL(Mine, "Ac.PS_ID, Ac.Status_ID, Sum(Ac.Ac_Quantity) As Qty", "Ac.PS_ID, Ac.Status_ID", V)
        If Sql = "" Then Return PTable("Select Top 0 0 As PS_ID, 0 As Status_ID, 0.0 As Qty")
        Return PTable("Select PS_ID, Status_ID, Sum(Qty) As Qty From (" & Sql & ") As X Group By PS_ID, Status_ID Order By PS_ID, Status_ID", V.ToArray)
    End Function

    ''' <summary>
    ''' What has already arrived of this delivery in the receiving book B: one row per product
    ''' version and lot status (PS_ID, Status_ID, Q) of its ledger lines carrying this
    ''' Delivery_ID. Read through mop when given.
    ''' </summary>
    Public Function Delivery_get_Content_Account_Arrived_Stat(ByVal B As Ac_Book, ByVal mop As Op) As DataTable
        Dim Tb As String = "[" & Replace(B.Ac_Table, "]", "]]") & "]"
        Dim Sql As String = "Select Ac.PS_ID, Ac.Status_ID, Sum(Ac.Ac_Quantity) As Q From " & Tb & " As Ac " &
                            "Where Ac.Delivery_ID=@p0 Group By Ac.PS_ID, Ac.Status_ID"
        Return PTable(If(mop Is Nothing, Nothing, mop.Transaction), Sql, IDValue)
    End Function

    ''' <summary>
    ''' What this delivery sends to the facilities the outside warehouse AW serves, one row per
    ''' facility and product version (CF_ID, 客户, PS_ID, Item_ID, 客户零件号, 名称, 产品通称, 版本,
    ''' 数量), in CF_ID and PS_ID order: the same columns as the receipt side
    ''' (Ac_Book.dtGet_SO_Delivery_Content), so that the two can be compared.
    ''' </summary>
    Public Function Get_Delivery_Content_To_AW(ByVal AW As t_Awarehouse) As DataTable
        Dim Sheets As New List(Of t_Account_Delivery_Sheet)
        Dim CFs As New List(Of Long)(DC.Column_To_ListOfLong(PTable("Select CF_ID From CF_AW Where AW_ID=@p0", AW.f_AW_ID), "CF_ID"))
        For Each S As t_Account_Delivery_Sheet In GetListOfAccount_Delivery_Sheet()
            If CFs.Contains(S.f_CF_ID) Then Sheets.Add(S)
        Next
        Dim V As New List(Of Object)
        Dim Sql As String = Content_SQL(Sheets, "ADS.CF_ID, Ac.PS_ID, Sum(Ac.Ac_Quantity) As Qty", "ADS.CF_ID, Ac.PS_ID", V)
        If Sql = "" Then Sql = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0.0 As Qty"
        Return PTable("Select CF.CF_ID, CF.CF_Chinese_Name As 客户, X.PS_ID, Product.Item_ID, Product.Product_PartNo As 客户零件号, " &
                      "Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称, PS_Version.PS_Version As 版本, Sum(X.Qty) As 数量 " &
                      "From (" & Sql & ") As X Inner Join Customer_Facility As CF On CF.CF_ID=X.CF_ID " &
                      "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID Inner Join Product On Product.Product_ID=PS_Version.Product_ID " &
                      "Group By CF.CF_ID, CF.CF_Chinese_Name, X.PS_ID, Product.Item_ID, Product.Product_PartNo, Product.Product_Chinese_Name, Product.Abb, PS_Version.PS_Version " &
                      "Order By CF.CF_ID, X.PS_ID", V.ToArray)
    End Function

    ''' <summary>
    ''' The receipts of this delivery in book B: one row per ledger line carrying this Delivery_ID
    ''' (SID, 入库单号, 日期, PS_ID, 产品, 版本, 状态, 数量), in date and sheet order.
    ''' </summary>
    Public Function Get_Receive_Record(ByVal B As Ac_Book) As DataTable
        Dim Tb As String = "[" & Replace(B.Ac_Table, "]", "]]") & "]"
        Return PTable("Select Ac.SID, Ac.Ac_RecordNo As 入库单号, Ac.Ac_Date As 日期, Ac.PS_ID, Product.Abb As 产品, PS_Version.PS_Version As 版本, " &
                      "LotStatus.LotStatus As 状态, Ac.Ac_Quantity As 数量 From " & Tb & " As Ac " &
                      "Left Join PS_Version On PS_Version.PS_ID=Ac.PS_ID Left Join Product On Product.Product_ID=PS_Version.Product_ID " &
                      "Left Join LotStatus On LotStatus.LotStatus_ID=Ac.Status_ID " &
                      "Where Ac.Delivery_ID=@p0 Order By Ac.Ac_Date, Ac.SID, Ac.PS_ID", IDValue)
    End Function

    ''' <summary>
    ''' Deliveries for choosing a service: those of unit Bu_ID to facility CF_ID dated within the
    ''' last DayNum days, newest first, matching Filter (track, DC or contract number) when it is not
    ''' "". Without IncludeLeft only the ones not fully arrived (Done 0 or null) are listed.
    ''' </summary>
    Public Shared Function Query_Delivery_Service_For_Selection(ByVal IncludeLeft As Boolean, ByVal Bu_ID As Integer, ByVal CF_ID As Integer,
                                                                ByVal Filter As String, ByVal DayNum As Integer) As DataTable
        Dim Sql As String = "Select AD.Delivery_ID, AD.TrackNo As 跟踪号, AD.Delivery_Date As 发货日期, AD.Shiping_Date As 船期, AD.Dc_No As DC号, " &
                            "AD.Contract_No As 合同号, LC.LC_Name As 物流公司, AD.Fee As 运费, AD.Done As 完全交付 " &
                            "From Account_Delivery As AD Left Join LC On LC.LC_ID=AD.LC_ID " &
                            "Where AD.Bu_ID=@p0 And AD.CF_ID=@p1 And AD.Delivery_Date>=@p2 "
        If Not IncludeLeft Then Sql &= "And Isnull(AD.Done,0)=0 "
        If Filter <> "" Then Sql &= "And (AD.TrackNo Like @p3 Or AD.Dc_No Like @p3 Or AD.Contract_No Like @p3) "
        Sql &= "Order By AD.Delivery_Date Desc, AD.Delivery_ID Desc"
        Return PTable(Sql, Bu_ID, CF_ID, DC.Get_Db_Today().AddDays(-DayNum), "%" & Filter & "%")
    End Function
#End Region

#Region "Delivery lists"
    ''' <summary>
    ''' The delivery list of the logistics window: the deliveries of company Company_ID dated (Delivery_Date) within Dop,
    ''' of which every word of F is found in the tracking, DC, contract or check number, the driver, plate, address,
    ''' remarks, facility or carrier name, or the delivery's ID; newest first. One row a delivery: unit (业务车间),
    ''' dates, days on the road (路程), way of transport, carrier, facility and address, truck left, arrival, 内外销
    ''' (国外 when Abroad), 样品 (neither batch nor spare), 备品 and 退货补货. Run it with To_DataTable (values as parameters).
    ''' </summary>
    Public Function Query(ByVal Company_ID As Integer, ByVal Dop As DateOption, ByVal F As String) As DataControl.Query
        Dim Q As New DataControl.Query(Me)
        Q.AppendSelectField(c_Delivery_ID, "")
        Q.AppendSelectField(c_Bu_ID, "")
        Q.AppendSelectField("(Select Bu.Bu_Name From Bu Where Bu.Bu_ID=Account_Delivery.Bu_ID)", "业务车间")
        Q.AppendSelectField(c_TrackNo, "跟踪号")
        Q.AppendSelectField(c_Delivery_Date, "出厂日期")
        Q.AppendSelectField(c_ETA, "路程")
        Q.AppendSelectField(c_Shiping_Date, "船期")
        Q.AppendSelectField("(Select DT.Delivery From DT Where DT.DT_ID=Account_Delivery.DT_ID)", "运输方式")
        Q.AppendSelectField("(Select LC.LC_Name From LC Where LC.LC_ID=Account_Delivery.LC_ID)", "物流公司")
        Q.AppendSelectField(c_Dc_No, "DC号")
        Q.AppendSelectField(c_Contract_No, "合同号")
        Q.AppendSelectField(Sql_CF_Name, "客户工厂")
        Q.AppendSelectField(c_CF_Address, "目的地址")
        Q.AppendSelectField(c_Driver, "司机")
        Q.AppendSelectField(c_LicencePlateNo, "车牌")
        Q.AppendSelectField(c_TruckLeft, "货车离开")
        Q.AppendSelectField(c_Arrive_Date, "到达")
        Q.AppendSelectField("Case When Isnull(Account_Delivery.Abroad,0)=1 Then N'国外' Else N'国内' End", "内外销")
        Q.AppendSelectField("Convert(bit,Case When Isnull(Account_Delivery.Mass,0)=0 And Isnull(Account_Delivery.IsBackUp,0)=0 Then 1 Else 0 End)", "样品")
        Q.AppendSelectField("Convert(bit,Isnull(Account_Delivery.IsBackUp,0))", "备品")
        Q.AppendSelectField("Convert(bit,Isnull(Account_Delivery.IsReplenishment,0))", "退货补货")
        Q.AppendSelectField(c_Done, "完全交付")
        Q.AppendSelectField(c_Fee, "运费")
        Q.AppendSelectField(c_Sender_Remark, "发货备注")
        Q.AppendSelectField(c_Receiver_Remark, "收货备注")
        Q.AppendWhere(c_Company_ID, Company_ID, "=")
        Dim S As Date = Bu.Query_Date_Start(Dop, Today)
        Dim E As Date = Bu.Query_Date_End(Dop, Today)
        If S > #1/1/1900# Then Q.AppendWhere(c_Delivery_Date, S, ">=")
        If E < #12/31/9999# Then Q.AppendWhere(c_Delivery_Date, E, "<")
        For Each W In DC.NotNull(F).Split(New Char() {" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
            Q.AppendWhere(Sql_Filter_Text, "%" & W & "%", "Like")
        Next
        Q.s_OrderBy = c_Delivery_Date & " Desc," & c_Delivery_ID & " Desc"
        Return Q
    End Function

    ''' <summary>
    ''' As Query, limited to the deliveries whose Delivery_ID is among those the select IDSelect returns (the logistics
    ''' window's date checks: a delivery dated in another year, month or day than its stock sheets).
    ''' </summary>
    Public Function Query_Date_Exception(ByVal Company_ID As Integer, ByVal Dop As DateOption, ByVal F As String, ByVal IDSelect As String) As DataControl.Query
        Dim Q As DataControl.Query = Query(Company_ID, Dop, F)
        If DC.NotNull(IDSelect).Trim <> "" Then Q.s_WhereOther = " And Account_Delivery.Delivery_ID In (" & IDSelect & ")"
        Return Q
    End Function

    Private Const Sql_CF_Name As String = "(Select Isnull(Customer_Facility.CF_Chinese_Name,Customer_Facility.CF_English_Name) From Customer_Facility Where Customer_Facility.CF_ID=Account_Delivery.CF_ID)"
    ''' <summary>The texts a word of the list's filter is looked for in, as one expression.</summary>
    Private Const Sql_Filter_Text As String =
        "(Isnull(Account_Delivery.TrackNo,'')+' '+Isnull(Account_Delivery.Dc_No,'')+' '+Isnull(Account_Delivery.Contract_No,'')+' '+" &
        "Isnull(Account_Delivery.CheckNo,'')+' '+Isnull(Account_Delivery.Driver,'')+' '+Isnull(Account_Delivery.LicencePlateNo,'')+' '+" &
        "Isnull(Account_Delivery.CF_Address,'')+' '+Isnull(Account_Delivery.Sender_Remark,'')+' '+Isnull(Account_Delivery.Receiver_Remark,'')+' '+" &
        "Isnull(Account_Delivery.Delivery_Remark,'')+' '+Isnull(" & Sql_CF_Name & ",'')+' '+" &
        "Isnull((Select LC.LC_Name From LC Where LC.LC_ID=Account_Delivery.LC_ID),'')+' '+Convert(nvarchar(20),Account_Delivery.Delivery_ID))"
#End Region

#Region "Operations"
    ''' <summary>
    ''' Marks the deliveries fully arrived (Done=1, Part_Done=0).
    ''' </summary>
    Public Shared Sub Ini_Delivery_Done(ByVal IDs As List(Of Long))
        Set_Done(IDs, True)
    End Sub

    ''' <summary>
    ''' Marks the deliveries not fully arrived (Done=0); Part_Done follows their sheets.
    ''' </summary>
    Public Shared Sub Ini_Delivery_Done_Not(ByVal IDs As List(Of Long))
        Set_Done(IDs, False)
    End Sub

    Private Shared Sub Set_Done(ByVal IDs As List(Of Long), ByVal Done As Boolean)
        If IDs Is Nothing OrElse IDs.Count = 0 Then Exit Sub
        Dim mop As New Op(0, "Account_Delivery", "完全交付", OP_Mode.Update)
        Try
            For Each ID As Long In IDs
                Dim D As New t_Account_Delivery(mop, ID)
                If D.IDValue <= 0 Then Continue For
                Dim Part As Boolean = False
                If Not Done Then Part = D.Sheets_Done_Count() > 0
                mop.Update("Account_Delivery", "Done,Part_Done", New Object() {Done, Part}, "Delivery_ID", ID)
            Next
            mop.Commit()
        Catch ex As Exception
            DataControl.Op.AfterFail(mop)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Takes back the fully-arrived mark of one delivery (Done=0, Part_Done from its sheets).
    ''' Returns the committed Op, or Nothing when the delivery does not exist or the write failed.
    ''' </summary>
    Public Shared Function op_Delivery_Done_Undo(ByVal Delivery_ID As Long) As Op
        Dim mop As New Op(0, "Account_Delivery", "撤销完全交付", OP_Mode.Update)
        Try
            Dim D As New t_Account_Delivery(mop, Delivery_ID)
            If D.IDValue <= 0 Then
                mop.RollBack()
                Return Nothing
            End If
            mop.Update("Account_Delivery", "Done,Part_Done", New Object() {False, D.Sheets_Done_Count() > 0}, "Delivery_ID", Delivery_ID)
            mop.Commit()
            Return mop
        Catch ex As Exception
            DataControl.Op.AfterFail(mop)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' How many sheets of this delivery are marked done.
    ''' </summary>
    Private Function Sheets_Done_Count() As Integer
        Dim N As Integer = 0
        For Each S As t_Account_Delivery_Sheet In GetListOfAccount_Delivery_Sheet()
            If S.f_Done Then N += 1
        Next
        Return N
    End Function

    ''' <summary>
    ''' Sets Done and Part_Done of this delivery from its sheets after a receipt (or its delete)
    ''' in the sale office: Done when every sheet is done and their receiving books hold all they
    ''' carry, Part_Done when only some is in; a delivery that becomes done takes the receipt's
    ''' date as its arrival date. Runs inside mop.
    ''' </summary>
    Public Sub Update_Done_PartDone(ByVal Acs As Ac_Sheet, ByVal mop As Op)
        Dim Q As New t_Account_Delivery_Sheet(mop)
        Dim DT As DataTable = Q.SmartQuery("*", "Delivery_ID", IDValue)
        Dim N As Integer = DT.Rows.Count, NDone As Integer = 0
        For Each R As DataRow In DT.Rows
            If CBool(DC.Isnull(R("Done"), False)) Then NDone += 1
        Next
        Dim Done As Boolean = N > 0 AndAlso NDone = N AndAlso Received_In_Full(DT.Rows.Cast(Of DataRow).Select(Function(R) New t_Account_Delivery_Sheet(R)).ToList, mop)
        Dim Part As Boolean = Not Done AndAlso (NDone > 0 OrElse Delivery_get_Content_Account_Arrived_Stat(Acs.Ac_Book, mop).Rows.Count > 0)
        If Done Then
            mop.Update("Account_Delivery", "Done,Part_Done,Arrive_Date,Arrive_Ac_Book_ID,Arrive_Inventory_Type",
                       New Object() {True, False, Acs.Ac_Day, Acs.Ac_Book.ID, DC.Isnull(GetValue(c_Arrive_Inventory_Type), 1)}, "Delivery_ID", IDValue)
            SetValue(c_Arrive_Date, Acs.Ac_Day)
        Else
            mop.Update("Account_Delivery", "Done,Part_Done", New Object() {False, Part}, "Delivery_ID", IDValue)
        End If
        SetValue(c_Done, Done)
        SetValue(c_Part_Done, Part)
    End Sub

    ''' <summary>
    ''' Whether the receiving books the sheets of this delivery name (Arrive_Ac_Book_ID) hold
    ''' together, per product version, at least what the sheets carry. Read inside mop.
    ''' </summary>
    Public Function Received_In_Full(ByVal Sheets As List(Of t_Account_Delivery_Sheet), ByVal mop As Op) As Boolean
        Dim V As New List(Of Object)
        Dim Sql As String = Content_SQL(Sheets, "Ac.PS_ID, Sum(Ac.Ac_Quantity) As Qty", "Ac.PS_ID", V)
        If Sql = "" Then Return True
        Dim Arrived As List(Of DataTable) = Sheets.Select(Function(S) S.f_Arrive_Ac_Book_ID).Distinct.Select(Function(B) Delivery_get_Content_Account_Arrived_Stat(New Ac_Book(CLng(B)), mop)).ToList
        For Each R As DataRow In PTable(mop.Transaction, "Select PS_ID, Sum(Qty) As Qty From (" & Sql & ") As X Group By PS_ID", V.ToArray).Rows
            If CDec(DC.Isnull(R("Qty"), 0)) > Arrived.Sum(Function(A) CDec(DC.Isnull(A.Compute("Sum(Q)", "PS_ID=" & CInt(R("PS_ID"))), 0))) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Merges the deliveries into the first of the list: the sheets of the others move to it and
    ''' the others, then empty, are deleted. All in one transaction.
    ''' </summary>
    Public Shared Sub Delivery_Emerge(ByVal IDs As List(Of Long))
        If IDs Is Nothing OrElse IDs.Count < 2 Then Exit Sub
        Dim Target As Long = IDs(0)
        Dim mop As New Op(0, "Account_Delivery", "合并物流", OP_Mode.Update)
        Try
            For i As Integer = 1 To IDs.Count - 1
                If IDs(i) = Target Then Continue For
                mop.Update("Account_Delivery_Sheet", "Delivery_ID", Target, "Delivery_ID", IDs(i))
                mop.Update("Logistics_Sheet_Item", "Delivery_ID", Target, "Delivery_ID", IDs(i))
                mop.Delete("Account_Delivery", "Delivery_ID", IDs(i))
            Next
            mop.Commit()
        Catch ex As Exception
            DataControl.Op.AfterFail(mop)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes this delivery when no sheet belongs to it any more. True when it was deleted.
    ''' </summary>
    Public Function TryToDeleteEmptyLogis() As Boolean
        If IDValue <= 0 Then Return False
        If GetListOfAccount_Delivery_Sheet().Count > 0 Then Return False
        Delete()
        Return True
    End Function

    ''' <summary>
    ''' Splits the sheets off into a new delivery: a copy of this one with the new track number and
    ''' delivery date, not done; the sheets move to it. Returns the new delivery, or Nothing when
    ''' there is nothing to move or the write failed.
    ''' </summary>
    Public Function Divide_To_Another_Delivery(ByVal TrackNo As String, ByVal Delivery_Date As Date, ByVal Sheets As List(Of t_Account_Delivery_Sheet)) As t_Account_Delivery
        If Sheets Is Nothing OrElse Sheets.Count = 0 Then Return Nothing
        Dim mop As New Op(0, "Account_Delivery", "拆分物流", OP_Mode.Insert)
        Try
            Dim N As New t_Account_Delivery(mop)
            For Each C As String In Cols
                If C.ToLower = c_Delivery_ID.ToLower Then Continue For
                Dim V As Object = GetValue(C)
                If V IsNot Nothing Then N.SetValue(C, V)
            Next
            N.f_TrackNo = TrackNo
            N.f_Delivery_Date = Delivery_Date
            N.f_Done = False
            N.f_Part_Done = False
            N.f_Insert_Time = DC.Get_Db_Now()
            N.Insert(mop)
            For Each S As t_Account_Delivery_Sheet In Sheets
                mop.Update("Account_Delivery_Sheet", "Delivery_ID", N.IDValue, "ADS_ID", S.IDValue)
                S.SetValue(t_Account_Delivery_Sheet.c_Delivery_ID, N.IDValue)
            Next
            mop.Commit()
            Return N
        Catch ex As Exception
            DataControl.Op.AfterFail(mop)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Object <--> Control"
    Public Sub ClearControlPair()
        Dic_Field_Control.Clear()
        Dic_Field_RadioButton.Clear()
    End Sub

    ''' <summary>
    ''' Binds a field to a control (TextBox, Label, ComboBox, DateTimePicker or CheckBox); a field
    ''' already bound throws, so call ClearControlPair before binding again.
    ''' </summary>
    Public Sub Add_ControlPair(ByVal Field As en_Account_Delivery, ByVal Ctrl As Control)
        Dic_Field_Control.Add(Field, Ctrl)
    End Sub

    ''' <summary>
    ''' Binds a Boolean field to two radio buttons: RadioTrue for True, RadioFalse for False.
    ''' </summary>
    Public Sub Add_RadioButtonPair(ByVal Field As en_Account_Delivery, ByVal RadioTrue As RadioButton, ByVal RadioFalse As RadioButton)
        Dic_Field_RadioButton.Add(Field, New Tuple(Of RadioButton, RadioButton)(RadioTrue, RadioFalse))
    End Sub

    ''' <summary>
    ''' Shows the fields in their controls. A value a control cannot show leaves that control as it
    ''' was; an empty date leaves the picker as it was.
    ''' </summary>
    Public Sub Fill_Control_By_Object()
        For Each Field In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(Field)
            Dim V As Object = GetValue(GetColName(Field))
            Try
                If TypeOf Ctrl Is Label OrElse TypeOf Ctrl Is TextBox Then
                    Ctrl.Text = If(V Is Nothing, "", CStr(V))
                ElseIf TypeOf Ctrl Is ComboBox Then
                    Dim Cbo As ComboBox = DirectCast(Ctrl, ComboBox)
                    If Cbo.DataSource Is Nothing Then
                        Cbo.Text = If(V Is Nothing, "", CStr(V))
                    ElseIf V IsNot Nothing Then
                        Cbo.SelectedValue = V
                    End If
                ElseIf TypeOf Ctrl Is DateTimePicker Then
                    If V IsNot Nothing AndAlso CDate(V) <> Date.MinValue Then DirectCast(Ctrl, DateTimePicker).Value = CDate(V)
                ElseIf TypeOf Ctrl Is CheckBox Then
                    DirectCast(Ctrl, CheckBox).Checked = CBool(If(V, False))
                End If
            Catch ex As Exception
            End Try
        Next
        For Each Field In Dic_Field_RadioButton.Keys
            Dim rp As Tuple(Of RadioButton, RadioButton) = Dic_Field_RadioButton(Field)
            Dim B As Boolean = CBool(If(GetValue(GetColName(Field)), False))
            rp.Item1.Checked = B
            rp.Item2.Checked = Not B
        Next
    End Sub

    ''' <summary>
    ''' Copies the controls back into the fields (through SetPropertyValue, converting); a value that
    ''' does not convert leaves its field unchanged. A radio pair takes RadioTrue.Checked.
    ''' </summary>
    Public Sub Fill_Object_By_Control()
        For Each Field In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(Field)
            Dim Col As String = GetColName(Field)
            Try
                If TypeOf Ctrl Is Label OrElse TypeOf Ctrl Is TextBox Then
                    SetPropertyValue(Col, Ctrl.Text)
                ElseIf TypeOf Ctrl Is ComboBox Then
                    Dim Cbo As ComboBox = DirectCast(Ctrl, ComboBox)
                    If Cbo.DataSource Is Nothing Then
                        SetPropertyValue(Col, Cbo.Text)
                    Else
                        SetPropertyValue(Col, Cbo.SelectedValue)
                    End If
                ElseIf TypeOf Ctrl Is DateTimePicker Then
                    SetPropertyValue(Col, DirectCast(Ctrl, DateTimePicker).Value)
                ElseIf TypeOf Ctrl Is CheckBox Then
                    SetPropertyValue(Col, DirectCast(Ctrl, CheckBox).Checked)
                End If
            Catch ex As Exception
            End Try
        Next
        For Each Field In Dic_Field_RadioButton.Keys
            Try
                SetPropertyValue(GetColName(Field), Dic_Field_RadioButton(Field).Item1.Checked)
            Catch ex As Exception
            End Try
        Next
    End Sub
#End Region
End Class
