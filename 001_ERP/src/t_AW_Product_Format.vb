Imports DataControl

''' <summary>Table: AW_Product_Format (t_AW_Product_Format)
''' How a product is shown in the product grid of one outside warehouse: colours by Color.Name,
''' bold and italic flags and the font size. One row per AW_ID and Product_ID.
''' </summary>
Public Class t_AW_Product_Format
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants in the database's own case, passed by the f_ properties to GetValue,
    ''' SetValue and NewDirtyCol; mCols holds them in lower case.
    ''' </summary>
    Public Const c_APF_ID As String = "APF_ID"
    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_BackColor As String = "BackColor"
    Public Const c_ForeColor As String = "ForeColor"
    Public Const c_FontBold As String = "FontBold"
    Public Const c_FontItalic As String = "FontItalic"
    Public Const c_FontSize As String = "FontSize"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "APF_ID,AW_ID,Product_ID,BackColor,ForeColor,FontBold,FontItalic,FontSize"
    ''' <summary>
    ''' Same text as cl_Field and returned by s_F_C, so the two lists and mCols must be changed
    ''' together and kept in one order.
    ''' </summary>
    Public Const cl_Field_C As String = "APF_ID,AW_ID,Product_ID,BackColor,ForeColor,FontBold,FontItalic,FontSize"
    ''' <summary>
    ''' Empty lists: the s_FSum and s_FDot overrides report none of the columns, FontSize included,
    ''' in the sum or decimal lists.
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
    ''' Left Nothing until set through Default_ConnectionString and Default_DataBase; this class
    ''' gives them no value itself.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "AW_Product_Format"

    ''' <summary>
    ''' APF_ID is the key reported by IDCol and has no f_ property, so code in this class never
    ''' writes it; being Shared, it is the same for every instance.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_APF_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"apf_id", "aw_id", "product_id", "backcolor", "forecolor", "fontbold", "fontitalic", "fontsize"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to AW_Product_Format.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A Nothing name compares equal to "" in Visual Basic, so it also falls back to
            ' AW_Product_Format.
            If mTable = "" Then
                mTable = "AW_Product_Format"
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
            ' The Shared list itself is returned, so any change made to it through Cols reaches
            ' every instance.
            Return mCols
        End Get
    End Property

#End Region

#Region "字段映射"
    Public Property f_AW_ID() As Integer
        Get
            ' The Object from GetValue is converted to Integer on return, so a Nothing value reads
            ' as 0.
            Return MyBase.GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            ' Store, then NewDirtyCol: each setter in this region records the changed column right
            ' after storing the value.
            MyBase.SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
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
    Public Property f_BackColor() As String
        Get
            ' The colour is kept as a name string, not a Color; a Nothing value stays Nothing, so
            ' a reader has to handle a missing colour itself.
            Return MyBase.GetValue(c_BackColor)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_BackColor, Value)
            NewDirtyCol(c_BackColor)
        End Set
    End Property
    Public Property f_ForeColor() As String
        Get
            Return MyBase.GetValue(c_ForeColor)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_ForeColor, Value)
            NewDirtyCol(c_ForeColor)
        End Set
    End Property
    Public Property f_FontBold() As Boolean
        Get
            ' Converted to Boolean on return, so a Nothing value reads as False; Get_Font_Style
            ' relies on that to leave the style unchanged.
            Return MyBase.GetValue(c_FontBold)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_FontBold, Value)
            NewDirtyCol(c_FontBold)
        End Set
    End Property
    Public Property f_FontItalic() As Boolean
        Get
            Return MyBase.GetValue(c_FontItalic)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_FontItalic, Value)
            NewDirtyCol(c_FontItalic)
        End Set
    End Property
    Public Property f_FontSize() As Single
        Get
            ' Converted to Single on return; a Nothing value reads as 0.
            Return MyBase.GetValue(c_FontSize)
        End Get
        Set(ByVal Value As Single)
            MyBase.SetValue(c_FontSize, Value)
            NewDirtyCol(c_FontSize)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Builds the object from a row already read; there is no constructor that loads by APF_ID,
    ''' unlike t_AW_Product_BOM.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
#End Region

#Region "需独立开发的表函数"
    ''' <summary>
    ''' The stored bold and italic flags as a FontStyle, Regular when neither is set.
    ''' </summary>
    Public Function Get_Font_Style() As FontStyle
        ' Starts from Regular, which is zero, and ORs in each set flag: bold only gives Bold, both
        ' give Bold Or Italic, neither leaves Regular.
        Dim S As FontStyle = FontStyle.Regular
        If f_FontBold Then S = S Or FontStyle.Bold
        ' The two checks are independent, so italic is added whether or not bold was set; no flag
        ' removes a style already added.
        If f_FontItalic Then S = S Or FontStyle.Italic
        Return S
    End Function
#End Region

End Class
