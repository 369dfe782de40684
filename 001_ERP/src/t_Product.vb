Imports DataControl

''' <summary>Table: Product (t_Product)
''' A product of a program. Current_PS is the PS_ID of its current structure version.
''' </summary>
Public Class t_Product
    Inherits BaseTable

    ''' <summary>
    ''' The c_ constants are the column names that the f_ properties below pass to GetValue,
    ''' SetValue and NewDirtyCol. They cover only part of cl_Field, so most columns of the table
    ''' have no typed accessor in this class.
    ''' </summary>
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_Product_Chinese_Name As String = "Product_Chinese_Name"
    Public Const c_Product_PartNo As String = "Product_PartNo"
    Public Const c_Product_Customer_DrawNo As String = "Product_Customer_DrawNo"
    Public Const c_Product_Version As String = "Product_Version"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_Abb As String = "Abb"
    Public Const c_Current_PS As String = "Current_PS"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Product_ID,Program_ID,Bu_ID,Product_Chinese_Name,Product_English_Name,Product_PartNo,Product_Description,Product_DrawNo,Product_Customer_DrawNo,Product_Version,Product_status,Item_ID,Package_ID,MPT_ID,Use_Exist_Product,PID,Phrase_ID,Designer,Editor,Abb,Product_Remark,Share,Audit,Current_PS,Paper_Storage_Position,RALDATEC_PartNo,Car_Code,CF_PName,Certificate_Product_Name,Certificate_Product_Name_Remark,STP_ID,P_KisCode,Assembly_Line_Design_ID"
    ''' <summary>
    ''' Identical to cl_Field and returned by s_F_C. A column added to the table therefore has to go
    ''' into cl_Field, cl_Field_C and mCols together, in the same position, to keep the three lists
    ''' in step.
    ''' </summary>
    Public Const cl_Field_C As String = "Product_ID,Program_ID,Bu_ID,Product_Chinese_Name,Product_English_Name,Product_PartNo,Product_Description,Product_DrawNo,Product_Customer_DrawNo,Product_Version,Product_status,Item_ID,Package_ID,MPT_ID,Use_Exist_Product,PID,Phrase_ID,Designer,Editor,Abb,Product_Remark,Share,Audit,Current_PS,Paper_Storage_Position,RALDATEC_PartNo,Car_Code,CF_PName,Certificate_Product_Name,Certificate_Product_Name_Remark,STP_ID,P_KisCode,Assembly_Line_Design_ID"
    ''' <summary>
    ''' Each of these strings is returned unchanged by the s_ override of the same name, and each _C
    ''' string by the matching _C override.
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
    ''' Per-instance storage behind Default_ConnectionString and Default_DataBase. Nothing in this
    ''' class gives them a value, so they stay Nothing until a caller sets them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' VB runs this initialiser only after MyBase.New returns, so while the base constructor runs
    ''' the field is still Nothing. The Table getter covers that window.
    ''' </summary>
    Dim mTable As String = "Product"

    ''' <summary>
    ''' Shared by every instance; IDCol hands it out as the name of the key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Product_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"product_id", "program_id", "bu_id", "product_chinese_name", "product_english_name", "product_partno", "product_description", "product_drawno", "product_customer_drawno", "product_version", "product_status", "item_id", "package_id", "mpt_id", "use_exist_product", "pid", "phrase_id", "designer", "editor", "abb", "product_remark", "share", "audit", "current_ps", "paper_storage_position", "raldatec_partno", "car_code", "cf_pname", "certificate_product_name", "certificate_product_name_remark", "stp_id", "p_kiscode", "assembly_line_design_id"})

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
    ''' <summary>
    ''' s_F and s_F_C return the case-preserved names, while Cols returns the lower-case list. Both
    ''' hold the same 33 columns in the same order.
    ''' </summary>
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
    ''' The setter only stores the string on this instance; the Shared fields and other instances
    ''' are untouched.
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Product.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In VB a Nothing string compares equal to "", so both the uninitialised field and an
            ' explicit empty name take this branch. The fallback is written back, so later calls
            ' skip it.
            If mTable = "" Then
                mTable = "Product"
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

#End Region

#Region "字段映射"
    Public Property f_Product_ID() As Integer
        Get
            ' Each getter reads its column from the base record by the c_ name.
            Return MyBase.GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            ' Each setter stores the value with SetValue, then passes the same column name to
            ' NewDirtyCol. Code that calls SetValue directly does not make that second call.
            MyBase.SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_Program_ID() As Integer
        Get
            Return MyBase.GetValue(c_Program_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Program_ID, Value)
            NewDirtyCol(c_Program_ID)
        End Set
    End Property
    Public Property f_Product_Chinese_Name() As String
        Get
            Return MyBase.GetValue(c_Product_Chinese_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Product_Chinese_Name, Value)
            NewDirtyCol(c_Product_Chinese_Name)
        End Set
    End Property
    Public Property f_Product_PartNo() As String
        Get
            Return MyBase.GetValue(c_Product_PartNo)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Product_PartNo, Value)
            NewDirtyCol(c_Product_PartNo)
        End Set
    End Property
    Public Property f_Product_Customer_DrawNo() As String
        Get
            Return MyBase.GetValue(c_Product_Customer_DrawNo)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Product_Customer_DrawNo, Value)
            NewDirtyCol(c_Product_Customer_DrawNo)
        End Set
    End Property
    Public Property f_Product_Version() As String
        Get
            Return MyBase.GetValue(c_Product_Version)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Product_Version, Value)
            NewDirtyCol(c_Product_Version)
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
    Public Property f_Abb() As String
        Get
            Return MyBase.GetValue(c_Abb)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Abb, Value)
            NewDirtyCol(c_Abb)
        End Set
    End Property
    ''' <summary>
    ''' Unlike f_Program_ID and f_Item_ID, this key has no cached related-object property in this
    ''' class.
    ''' </summary>
    Public Property f_Current_PS() As Integer
        Get
            Return MyBase.GetValue(c_Current_PS)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Current_PS, Value)
            NewDirtyCol(c_Current_PS)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The Long ID goes straight to the base constructor. The related-object getters call the Op
    ''' overload with an Integer key, which widens to Long without loss.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    ''' <summary>
    ''' This is the overload that the Program and Item getters below use, passing MyBase.Op as mop.
    ''' </summary>
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "关联对象"
    ''' <summary>
    ''' Caches for Program and Item. Each stays Nothing until its getter first sees a positive key,
    ''' and no setter clears it.
    ''' </summary>
    Private _objProgram As t_Program
    Private _objItem As t_Item

    ''' <summary>
    ''' 对象:t_Program;外键:f_Program_ID. Loaded once, through the same Op as this record.
    ''' </summary>
    Public ReadOnly Property Program As t_Program
        Get
            ' When f_Program_ID is 0 or below, nothing is loaded, Nothing is returned, and the
            ' check repeats on the next call. Once an object is loaded it is returned even if
            ' f_Program_ID is later changed: loaded for 12, it is still returned after setting 15.
            If _objProgram Is Nothing AndAlso f_Program_ID > 0 Then
                _objProgram = New t_Program(MyBase.Op, f_Program_ID)
            End If
            Return _objProgram
        End Get
    End Property

    ''' <summary>
    ''' 对象:t_Item;外键:f_Item_ID, the material record of the product.
    ''' </summary>
    Public ReadOnly Property Item As t_Item
        Get
            ' Same rule as Program: a key of 0 or less yields Nothing, and a loaded t_Item is kept
            ' for the life of this object.
            If _objItem Is Nothing AndAlso f_Item_ID > 0 Then
                _objItem = New t_Item(MyBase.Op, f_Item_ID)
            End If
            Return _objItem
        End Get
    End Property

    ''' <summary>
    ''' Name, customer part number and version, as Product.ShowName shows them.
    ''' </summary>
    Public ReadOnly Property ShowName As String
        Get
            ' The parts are joined with single spaces and no Trim. "Bracket", "P-100" and "A2"
            ' give "Bracket P-100 A2"; an empty part number gives "Bracket  A2" with two spaces.
            Return f_Product_Chinese_Name & " " & f_Product_PartNo & " " & f_Product_Version
        End Get
    End Property
#End Region

End Class
