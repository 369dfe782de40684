''' <summary>Table: DS_Item_Income_Manifest (t_DS_Item_Income_Manifest)
''' A supplier's shipping note (manifest) for deliveries on the way: who sends them from where to
''' where, the carrier with its tracking number, when it left and how many hours it should take,
''' and whom to call on each side. Deliveries point to it by DSIM_ID.
''' </summary>
Public Class t_DS_Item_Income_Manifest
    Inherits BaseTable

    ''' <summary>
    ''' Column names as the row stores them. The f_ properties below read and write through these,
    ''' while mCols holds the same names in lower case.
    ''' </summary>
    Public Const c_DSIM_ID As String = "DSIM_ID"
    Public Const c_DSIM_No As String = "DSIM_No"
    Public Const c_Supplier_ID As String = "Supplier_ID"
    Public Const c_Supplier_Name As String = "Supplier_Name"
    Public Const c_Supplier_Contact As String = "Supplier_Contact"
    Public Const c_Supplier_Contact_Tel As String = "Supplier_Contact_Tel"
    Public Const c_Source_Address As String = "Source_Address"
    Public Const c_Des_Address As String = "Des_Address"
    Public Const c_Logis_Company As String = "Logis_Company"
    Public Const c_Logis_Contact As String = "Logis_Contact"
    Public Const c_Logis_Tel As String = "Logis_Tel"
    Public Const c_Logis_No As String = "Logis_No"
    Public Const c_Logis_Send_Time As String = "Logis_Send_Time"
    Public Const c_Logis_Hours As String = "Logis_Hours"
    Public Const c_RALDATEC_Contact As String = "RALDATEC_Contact"
    Public Const c_RALDATEC_Contact_Tel As String = "RALDATEC_Contact_Tel"
    ''' <summary>
    ''' Remark is the last column, so it is index 16 in both mCols and the enum. A new column has to
    ''' go in the same place in the constants, cl_Field, mCols and the enum.
    ''' </summary>
    Public Const c_Remark As String = "Remark"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "DSIM_ID,DSIM_No,Supplier_ID,Supplier_Name,Supplier_Contact,Supplier_Contact_Tel,Source_Address,Des_Address,Logis_Company,Logis_Contact,Logis_Tel,Logis_No,Logis_Send_Time,Logis_Hours,RALDATEC_Contact,RALDATEC_Contact_Tel,Remark"
    ''' <summary>
    ''' Identical to cl_Field here. s_F_C returns it just as s_F returns cl_Field.
    ''' </summary>
    Public Const cl_Field_C As String = "DSIM_ID,DSIM_No,Supplier_ID,Supplier_Name,Supplier_Contact,Supplier_Contact_Tel,Source_Address,Des_Address,Logis_Company,Logis_Contact,Logis_Tel,Logis_No,Logis_Send_Time,Logis_Hours,RALDATEC_Contact,RALDATEC_Contact_Tel,Remark"
    ''' <summary>
    ''' The sum and decimal-place lists are all empty for this table. The matching s_FSum, s_FDot2,
    ''' s_FDot4 and s_FDot10 overrides, with their _C forms, return them unchanged.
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
    ''' These are kept per instance and are read and written only through the
    ''' Default_ConnectionString and Default_DataBase overrides; nothing in this class sets them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "DS_Item_Income_Manifest"

    ''' <summary>
    ''' Shared by every instance. IDCol returns it, so the key column is given as DSIM_ID in mixed
    ''' case, not as the lower-case dsim_id of mCols.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_DSIM_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_DS_Item_Income_Manifest; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"dsim_id", "dsim_no", "supplier_id", "supplier_name", "supplier_contact", "supplier_contact_tel", "source_address", "des_address", "logis_company", "logis_contact", "logis_tel", "logis_no", "logis_send_time", "logis_hours", "raldatec_contact", "raldatec_contact_tel", "remark"})

#Region "固定代码"
    ''' <summary>
    ''' Each read-only override in this group returns one of the constants above, so these column
    ''' lists change only by editing those constants.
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
    ''' Plain pass-through to mDefault_ConnectionString. The value lives on this instance only.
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to DS_Item_Income_Manifest.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' This also catches Nothing, because Visual Basic treats a string that is Nothing as
            ' equal to "" when comparing with =.
            If mTable = "" Then
                mTable = "DS_Item_Income_Manifest"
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
    ''' Hands out the shared list itself, not a copy. Anything added or removed through Cols changes
    ''' the column list of every instance and shifts the indices GetColName relies on.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Has no As clause, so it returns Object. The enum converts to its number and indexes Cols;
    ''' for example, 物流单号 = 11 gives "logis_no". A value outside 0 to 16 makes the list indexer
    ''' throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_DS_Item_Income_Manifest)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' The getter converts whatever GetValue returns to Long on return. The setter stores the value
    ''' first and then passes the same column name to NewDirtyCol; every property in this region
    ''' follows this pattern.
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
    Public Property f_DSIM_No() As String
        Get
            Return MyBase.GetValue(c_DSIM_No)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_DSIM_No, Value)
            NewDirtyCol(c_DSIM_No)
        End Set
    End Property
    ''' <summary>
    ''' Supplier_ID is an Integer while the key DSIM_ID is a Long, so the getter's conversion throws
    ''' OverflowException for a stored value beyond Integer range.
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
    Public Property f_Supplier_Contact() As String
        Get
            Return MyBase.GetValue(c_Supplier_Contact)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Supplier_Contact, Value)
            NewDirtyCol(c_Supplier_Contact)
        End Set
    End Property
    Public Property f_Supplier_Contact_Tel() As String
        Get
            Return MyBase.GetValue(c_Supplier_Contact_Tel)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Supplier_Contact_Tel, Value)
            NewDirtyCol(c_Supplier_Contact_Tel)
        End Set
    End Property
    Public Property f_Source_Address() As String
        Get
            Return MyBase.GetValue(c_Source_Address)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Source_Address, Value)
            NewDirtyCol(c_Source_Address)
        End Set
    End Property
    Public Property f_Des_Address() As String
        Get
            Return MyBase.GetValue(c_Des_Address)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Des_Address, Value)
            NewDirtyCol(c_Des_Address)
        End Set
    End Property
    Public Property f_Logis_Company() As String
        Get
            Return MyBase.GetValue(c_Logis_Company)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Logis_Company, Value)
            NewDirtyCol(c_Logis_Company)
        End Set
    End Property
    Public Property f_Logis_Contact() As String
        Get
            Return MyBase.GetValue(c_Logis_Contact)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Logis_Contact, Value)
            NewDirtyCol(c_Logis_Contact)
        End Set
    End Property
    Public Property f_Logis_Tel() As String
        Get
            Return MyBase.GetValue(c_Logis_Tel)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Logis_Tel, Value)
            NewDirtyCol(c_Logis_Tel)
        End Set
    End Property
    Public Property f_Logis_No() As String
        Get
            Return MyBase.GetValue(c_Logis_No)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Logis_No, Value)
            NewDirtyCol(c_Logis_No)
        End Set
    End Property
    ''' <summary>
    ''' Typed as Date, so this getter returns a Date. Fill_Control_By_Object instead reads the raw
    ''' value and checks it with IsDate before converting.
    ''' </summary>
    Public Property f_Logis_Send_Time() As Date
        Get
            Return MyBase.GetValue(c_Logis_Send_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Logis_Send_Time, Value)
            NewDirtyCol(c_Logis_Send_Time)
        End Set
    End Property
    ''' <summary>
    ''' A Decimal, so hours can have a fractional part. When shown in a control it goes through
    ''' Convert.ToString, which formats it in the current culture.
    ''' </summary>
    Public Property f_Logis_Hours() As Decimal
        Get
            Return MyBase.GetValue(c_Logis_Hours)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Logis_Hours, Value)
            NewDirtyCol(c_Logis_Hours)
        End Set
    End Property
    Public Property f_RALDATEC_Contact() As String
        Get
            Return MyBase.GetValue(c_RALDATEC_Contact)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_RALDATEC_Contact, Value)
            NewDirtyCol(c_RALDATEC_Contact)
        End Set
    End Property
    Public Property f_RALDATEC_Contact_Tel() As String
        Get
            Return MyBase.GetValue(c_RALDATEC_Contact_Tel)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_RALDATEC_Contact_Tel, Value)
            NewDirtyCol(c_RALDATEC_Contact_Tel)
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
#End Region

#Region "构造函数"
    ''' <summary>
    ''' All three constructors only pass their argument on to BaseTable; how an ID or a DataRow
    ''' becomes field values is decided there.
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
#End Region

#Region "Object <--> Control"
    ''' <summary>
    ''' One control per field, held per instance. The dictionary is not shared, so each manifest
    ''' object needs its own bindings.
    ''' </summary>
    Private Dic_Field_Control As New Dictionary(Of en_DS_Item_Income_Manifest, Control)

    ''' <summary>
    ''' Binds a field to a control (TextBox, Label or DateTimePicker) for Fill_Control_By_Object;
    ''' binding a field again replaces its control.
    ''' </summary>
    Public Sub Add_ControlPair(ByVal Field As en_DS_Item_Income_Manifest, ByVal Ctrl As Control)
        Dic_Field_Control(Field) = Ctrl
    End Sub

    ''' <summary>Shows the fields in their controls; an empty date leaves the picker as it was.</summary>
    Public Sub Fill_Control_By_Object()
        ' The loop only reads the dictionary. Adding a binding while it runs would make the
        ' enumeration throw InvalidOperationException.
        For Each Field In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(Field)
            ' Looks the value up by the lower-case name from mCols, through GetColName, rather
            ' than by a c_ constant.
            Dim V As Object = GetValue(GetColName(Field))
            If TypeOf Ctrl Is DateTimePicker Then
                ' IsDate accepts a Date, or a string that parses as one. DBNull and non-date text
                ' fail it, so the picker keeps its old value instead of CDate throwing.
                If V IsNot Nothing AndAlso IsDate(V) Then DirectCast(Ctrl, DateTimePicker).Value = CDate(V)
            Else
                ' Convert.ToString turns DBNull.Value into an empty string, so a null column
                ' clears the box just as Nothing does. A number such as 12.5 shows as 12.5 or 12,5
                ' depending on the current culture.
                Ctrl.Text = If(V Is Nothing, "", Convert.ToString(V))
            End If
        Next
    End Sub

    ''' <summary>Clears the bound controls, for a row without a manifest (a picker shows now).</summary>
    Public Sub Fill_Control_By_EmptyObject()
        ' Only controls registered with Add_ControlPair are reset. The object's own field values
        ' are left unchanged.
        For Each Ctrl As Control In Dic_Field_Control.Values
            If TypeOf Ctrl Is DateTimePicker Then
                ' Now includes the time of day, so the picker shows the current moment rather than
                ' midnight.
                DirectCast(Ctrl, DateTimePicker).Value = Now
            Else
                Ctrl.Text = ""
            End If
        Next
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values; the
    ''' fields shown on the screens are named as the screens label them.
    ''' </summary>
    Public Enum en_DS_Item_Income_Manifest
        ''' <summary>
        ''' Written with explicit numbers, and each must equal its column's index in mCols; for
        ''' example, e_Supplier_ID = 2 is "supplier_id". Otherwise GetColName and
        ''' Fill_Control_By_Object read the wrong column.
        ''' </summary>
        e_DSIM_ID = 0
        Manifest编号 = 1
        e_Supplier_ID = 2
        供应商 = 3
        供应商联系人 = 4
        供应商华宝联系电话 = 5
        运送起始地址 = 6
        收货地址 = 7
        物流公司 = 8
        物流人员 = 9
        物流电话 = 10
        物流单号 = 11
        物流发出时间 = 12
        物流小时数 = 13
        神奇豹联系人 = 14
        神奇豹联系电话 = 15
        ''' <summary>
        ''' The highest value, 16, is the last index of mCols, which has 17 entries.
        ''' </summary>
        Manifest备注 = 16
    End Enum
#End Region
End Class
