Imports DataControl

''' <summary>
''' Table: WMRi_Item (t_WMRi_Item). One item's (parts report) or product version's (finished-goods
''' report) line of a stock monthly report (WMRi): opening stock, the month's ins and outs by kind,
''' closing stock, year-to-date totals and stock at subcontractors, in quantities.
''' </summary>
Public Class t_WMRi_Item
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_WMRi_Item
        ''' <summary>
        ''' Counting from e_MRI_ID at 0, the members end with e_Remark at 33, matching the 34 names
        ''' of mCols. GetColName(e_Inv_lm) passes index 6 and gets "inv_lm". A member inserted
        ''' anywhere but at the end shifts every later index and needs the same move in mCols.
        ''' </summary>
        e_MRI_ID
        e_MR_ID
        e_Item_ID
        e_IV_ID
        e_Product_ID
        e_PS_ID
        ''' <summary>
        ''' The 27 members from e_Inv_lm through e_InvWWK_Qty are the Decimal quantities. The six
        ''' before them are key columns, and e_Remark is the only text column.
        ''' </summary>
        e_Inv_lm
        e_Inv_Lm_Re
        e_InvNG_LM
        e_PurIn_Qty
        e_PurBuIn_Qty
        e_SelfIn_Qty
        e_ManuIn_Qty
        e_WWIn_Qty
        e_OtherIn_Qty
        e_In_Qty
        e_ManuOut_Qty
        e_SellBuOut_Qty
        e_WWOut_Qty
        e_OtherOut_Qty
        e_Out_Inside
        e_Out_Outside
        e_Out_Sample
        e_Out_Other
        e_Out_Qty
        e_Inv_Qty
        e_InvNG_Qty
        e_Y_ManuIn_Qty
        e_Y_OtherIn_Qty
        e_Y_IN
        e_Y_Out
        e_InvWWK_Lm
        e_InvWWK_Qty
        e_Remark
    End Enum

    ''' <summary>
    ''' These spellings are what GetValue, SetValue, NewDirtyCol and the field lists use. Inv_lm has
    ''' a lowercase m while InvNG_LM and InvWWK_Lm are cased differently, and the lists and
    ''' constants repeat each spelling exactly. A renamed constant therefore has to be renamed in
    ''' the lists as well.
    ''' </summary>
    Public Const c_MRI_ID As String = "MRI_ID"
    Public Const c_MR_ID As String = "MR_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Inv_lm As String = "Inv_lm"
    Public Const c_Inv_Lm_Re As String = "Inv_Lm_Re"
    Public Const c_InvNG_LM As String = "InvNG_LM"
    Public Const c_PurIn_Qty As String = "PurIn_Qty"
    Public Const c_PurBuIn_Qty As String = "PurBuIn_Qty"
    Public Const c_SelfIn_Qty As String = "SelfIn_Qty"
    Public Const c_ManuIn_Qty As String = "ManuIn_Qty"
    Public Const c_WWIn_Qty As String = "WWIn_Qty"
    Public Const c_OtherIn_Qty As String = "OtherIn_Qty"
    Public Const c_In_Qty As String = "In_Qty"
    Public Const c_ManuOut_Qty As String = "ManuOut_Qty"
    Public Const c_SellBuOut_Qty As String = "SellBuOut_Qty"
    Public Const c_WWOut_Qty As String = "WWOut_Qty"
    Public Const c_OtherOut_Qty As String = "OtherOut_Qty"
    Public Const c_Out_Inside As String = "Out_Inside"
    Public Const c_Out_Outside As String = "Out_Outside"
    Public Const c_Out_Sample As String = "Out_Sample"
    Public Const c_Out_Other As String = "Out_Other"
    Public Const c_Out_Qty As String = "Out_Qty"
    Public Const c_Inv_Qty As String = "Inv_Qty"
    Public Const c_InvNG_Qty As String = "InvNG_Qty"
    Public Const c_Y_ManuIn_Qty As String = "Y_ManuIn_Qty"
    Public Const c_Y_OtherIn_Qty As String = "Y_OtherIn_Qty"
    Public Const c_Y_IN As String = "Y_IN"
    Public Const c_Y_Out As String = "Y_Out"
    Public Const c_InvWWK_Lm As String = "InvWWK_Lm"
    Public Const c_InvWWK_Qty As String = "InvWWK_Qty"
    Public Const c_Remark As String = "Remark"

    ''' <summary>
    ''' cl_Field and cl_Field_C hold the same 34 names in enum order and equal s_F and s_F_C. A
    ''' column change has to be carried into all of them, mCols, the enum and the constants.
    ''' </summary>
    Public Const cl_Field As String = "MRI_ID,MR_ID,Item_ID,IV_ID,Product_ID,PS_ID,Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty,Remark"
    Public Const cl_Field_C As String = "MRI_ID,MR_ID,Item_ID,IV_ID,Product_ID,PS_ID,Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty,Remark"

    ''' <summary>
    ''' These per-instance settings back Default_ConnectionString and Default_DataBase. They stay
    ''' Nothing until a caller assigns them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "WMRi_Item"

    ''' <summary>
    ''' Because the field is Shared, every instance reports MRI_ID as its key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_MRI_ID
    ''' <summary>
    ''' A single list serves every instance. ReadOnly only stops the field being reassigned, so
    ''' changing the list returned by Cols changes it for all row objects and breaks the enum
    ''' mapping.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mri_id", "mr_id", "item_id", "iv_id", "product_id", "ps_id", "inv_lm", "inv_lm_re", "invng_lm", "purin_qty", "purbuin_qty", "selfin_qty", "manuin_qty", "wwin_qty", "otherin_qty", "in_qty", "manuout_qty", "sellbuout_qty", "wwout_qty", "otherout_qty", "out_inside", "out_outside", "out_sample", "out_other", "out_qty", "inv_qty", "invng_qty", "y_manuin_qty", "y_otherin_qty", "y_in", "y_out", "invwwk_lm", "invwwk_qty", "remark"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' The two-decimal lists are empty here; all quantities sit in the four-decimal lists instead,
    ''' which FormatDgv reads.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' s_FDot4 and s_FDot4_C list the 27 Decimal columns, which is everything except the six keys
    ''' and Remark. FormatDgv passes the _C list, so a new quantity column gets the four-decimal
    ''' format only once it is added here.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return "Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return "Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty"
        End Get
    End Property
    ''' <summary>
    ''' The ten-decimal lists are empty, so no column of this table uses them.
    ''' </summary>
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
    ''' <summary>
    ''' The sum lists repeat the 27 quantity columns of s_FDot4. Ini_Dr splits s_FSum_C to decide
    ''' which cells to zero, so a quantity column left out here stays DBNull in new grid rows.
    ''' </summary>
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return "Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            ' The full list equals cl_Field: all 34 names in enum order, Remark included.
            Return "MRI_ID,MR_ID,Item_ID,IV_ID,Product_ID,PS_ID,Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty,Remark"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "MRI_ID,MR_ID,Item_ID,IV_ID,Product_ID,PS_ID,Inv_lm,Inv_Lm_Re,InvNG_LM,PurIn_Qty,PurBuIn_Qty,SelfIn_Qty,ManuIn_Qty,WWIn_Qty,OtherIn_Qty,In_Qty,ManuOut_Qty,SellBuOut_Qty,WWOut_Qty,OtherOut_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,InvNG_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,InvWWK_Lm,InvWWK_Qty,Remark"
        End Get
    End Property
#End Region

    Public Overrides Property Default_ConnectionString() As String
        Get
            ' This is a plain pass-through of mDefault_ConnectionString, with no default or check.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to WMRi_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' VB's = operator treats Nothing as "". So the fallback also covers a field the
            ' initialiser has not reached, and the written-back value spares later reads the test.
            If mTable = "" Then
                mTable = "WMRi_Item"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            ' This is the key name in mixed case, not the lowercase form stored in mCols.
            Return mIDCol
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            ' The shared list itself is returned, not a copy, so callers should treat it as
            ' read-only.
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As en_WMRi_Item) As String
        ' The enum value is used directly as the list index, so e_Remark (33) gives "remark". An
        ' Integer cast to the enum outside 0 to 33 makes the List indexer throw
        ' ArgumentOutOfRangeException.
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each f_ property reads through GetValue with its c_ constant and, on set, hands the same
    ''' constant to SetValue and then to NewDirtyCol. VB converts the value read to the declared
    ''' type on return.
    ''' </summary>
    Public Property f_MRI_ID() As Long
        Get
            Return GetValue(c_MRI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MRI_ID, Value)
            NewDirtyCol(c_MRI_ID)
        End Set
    End Property
    ''' <summary>
    ''' MR_ID is Integer here, while t_WMRi holds its MR_ID key as Long. A stored value above
    ''' 2,147,483,647 would throw OverflowException when converted on read.
    ''' </summary>
    Public Property f_MR_ID() As Integer
        Get
            Return GetValue(c_MR_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_MR_ID, Value)
            NewDirtyCol(c_MR_ID)
        End Set
    End Property
    Public Property f_Item_ID() As Integer
        Get
            Return GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_Product_ID() As Integer
        Get
            Return GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    ''' <summary>
    ''' The property name keeps its column's spelling, so f_Inv_lm has the lowercase m of c_Inv_lm.
    ''' The Decimal properties begin here and cover exactly the 27 columns of the sum list.
    ''' </summary>
    Public Property f_Inv_lm() As Decimal
        Get
            Return GetValue(c_Inv_lm)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_lm, Value)
            NewDirtyCol(c_Inv_lm)
        End Set
    End Property
    Public Property f_Inv_Lm_Re() As Decimal
        Get
            Return GetValue(c_Inv_Lm_Re)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_Lm_Re, Value)
            NewDirtyCol(c_Inv_Lm_Re)
        End Set
    End Property
    Public Property f_InvNG_LM() As Decimal
        Get
            Return GetValue(c_InvNG_LM)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InvNG_LM, Value)
            NewDirtyCol(c_InvNG_LM)
        End Set
    End Property
    Public Property f_PurIn_Qty() As Decimal
        Get
            Return GetValue(c_PurIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_PurIn_Qty, Value)
            NewDirtyCol(c_PurIn_Qty)
        End Set
    End Property
    Public Property f_PurBuIn_Qty() As Decimal
        Get
            Return GetValue(c_PurBuIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_PurBuIn_Qty, Value)
            NewDirtyCol(c_PurBuIn_Qty)
        End Set
    End Property
    Public Property f_SelfIn_Qty() As Decimal
        Get
            Return GetValue(c_SelfIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_SelfIn_Qty, Value)
            NewDirtyCol(c_SelfIn_Qty)
        End Set
    End Property
    Public Property f_ManuIn_Qty() As Decimal
        Get
            Return GetValue(c_ManuIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_ManuIn_Qty, Value)
            NewDirtyCol(c_ManuIn_Qty)
        End Set
    End Property
    Public Property f_WWIn_Qty() As Decimal
        Get
            Return GetValue(c_WWIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_WWIn_Qty, Value)
            NewDirtyCol(c_WWIn_Qty)
        End Set
    End Property
    Public Property f_OtherIn_Qty() As Decimal
        Get
            Return GetValue(c_OtherIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_OtherIn_Qty, Value)
            NewDirtyCol(c_OtherIn_Qty)
        End Set
    End Property
    ''' <summary>
    ''' In_Qty is a stored column of its own, and nothing in this class adds the kinds of income
    ''' into it. A caller that changes PurIn_Qty, ManuIn_Qty or another kind must set the total as
    ''' well.
    ''' </summary>
    Public Property f_In_Qty() As Decimal
        Get
            Return GetValue(c_In_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_In_Qty, Value)
            NewDirtyCol(c_In_Qty)
        End Set
    End Property
    Public Property f_ManuOut_Qty() As Decimal
        Get
            Return GetValue(c_ManuOut_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_ManuOut_Qty, Value)
            NewDirtyCol(c_ManuOut_Qty)
        End Set
    End Property
    Public Property f_SellBuOut_Qty() As Decimal
        Get
            Return GetValue(c_SellBuOut_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_SellBuOut_Qty, Value)
            NewDirtyCol(c_SellBuOut_Qty)
        End Set
    End Property
    Public Property f_WWOut_Qty() As Decimal
        Get
            Return GetValue(c_WWOut_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_WWOut_Qty, Value)
            NewDirtyCol(c_WWOut_Qty)
        End Set
    End Property
    Public Property f_OtherOut_Qty() As Decimal
        Get
            Return GetValue(c_OtherOut_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_OtherOut_Qty, Value)
            NewDirtyCol(c_OtherOut_Qty)
        End Set
    End Property
    Public Property f_Out_Inside() As Decimal
        Get
            Return GetValue(c_Out_Inside)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Inside, Value)
            NewDirtyCol(c_Out_Inside)
        End Set
    End Property
    Public Property f_Out_Outside() As Decimal
        Get
            Return GetValue(c_Out_Outside)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Outside, Value)
            NewDirtyCol(c_Out_Outside)
        End Set
    End Property
    Public Property f_Out_Sample() As Decimal
        Get
            Return GetValue(c_Out_Sample)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Sample, Value)
            NewDirtyCol(c_Out_Sample)
        End Set
    End Property
    Public Property f_Out_Other() As Decimal
        Get
            Return GetValue(c_Out_Other)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Other, Value)
            NewDirtyCol(c_Out_Other)
        End Set
    End Property
    ''' <summary>
    ''' Out_Qty, like In_Qty, is stored rather than summed here from the out kinds above it, so it
    ''' has to be kept in step by whoever writes those.
    ''' </summary>
    Public Property f_Out_Qty() As Decimal
        Get
            Return GetValue(c_Out_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Qty, Value)
            NewDirtyCol(c_Out_Qty)
        End Set
    End Property
    ''' <summary>
    ''' Closing stock is likewise only stored. Nothing here derives it from opening stock plus
    ''' In_Qty minus Out_Qty, so all three must be written together to stay consistent.
    ''' </summary>
    Public Property f_Inv_Qty() As Decimal
        Get
            Return GetValue(c_Inv_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_Qty, Value)
            NewDirtyCol(c_Inv_Qty)
        End Set
    End Property
    Public Property f_InvNG_Qty() As Decimal
        Get
            Return GetValue(c_InvNG_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InvNG_Qty, Value)
            NewDirtyCol(c_InvNG_Qty)
        End Set
    End Property
    ''' <summary>
    ''' The year-to-date columns are plain stored values too, and nothing here accumulates them from
    ''' earlier months' lines.
    ''' </summary>
    Public Property f_Y_ManuIn_Qty() As Decimal
        Get
            Return GetValue(c_Y_ManuIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_ManuIn_Qty, Value)
            NewDirtyCol(c_Y_ManuIn_Qty)
        End Set
    End Property
    Public Property f_Y_OtherIn_Qty() As Decimal
        Get
            Return GetValue(c_Y_OtherIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_OtherIn_Qty, Value)
            NewDirtyCol(c_Y_OtherIn_Qty)
        End Set
    End Property
    Public Property f_Y_IN() As Decimal
        Get
            Return GetValue(c_Y_IN)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_IN, Value)
            NewDirtyCol(c_Y_IN)
        End Set
    End Property
    Public Property f_Y_Out() As Decimal
        Get
            Return GetValue(c_Y_Out)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_Out, Value)
            NewDirtyCol(c_Y_Out)
        End Set
    End Property
    Public Property f_InvWWK_Lm() As Decimal
        Get
            Return GetValue(c_InvWWK_Lm)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InvWWK_Lm, Value)
            NewDirtyCol(c_InvWWK_Lm)
        End Set
    End Property
    Public Property f_InvWWK_Qty() As Decimal
        Get
            Return GetValue(c_InvWWK_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InvWWK_Qty, Value)
            NewDirtyCol(c_InvWWK_Qty)
        End Set
    End Property
    ''' <summary>
    ''' Remark is in none of the decimal or sum lists, so FormatDgv does not format it and Ini_Dr
    ''' never writes 0 into it.
    ''' </summary>
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The constructors only forward their arguments to BaseTable; this class adds no loading or
    ''' checking.
    ''' </summary>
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
        ' The base constructor runs before Op is assigned, so anything it does happens without mop
        ' in place.
        MyBase.New()
        MyBase.Op = mop
    End Sub
#End Region

    ''' <summary>
    ''' Formats the quantity columns the grid shows (up to four decimals).
    ''' </summary>
    Public Sub FormatDgv(ByVal dgv As DataGridView)
        ' The 27 names of s_FDot4_C are passed with this pattern, so key and Remark columns keep
        ' whatever format they had. Read as a .NET custom numeric format, the pattern groups
        ' thousands, keeps at least one integer digit and shows at most four decimals, rounding
        ' any fifth. For example, 1234567.8 shows as 1,234,567.8 and 0 as 0.
        DataControl.AA.DV_Format_Columns(dgv, s_FDot4_C, "###,###,###,###,###,##0.####")
    End Sub

    ''' <summary>
    ''' Sets every quantity column of the new grid row dr that is still empty to 0, so that the
    ''' sums meet no empty value.
    ''' </summary>
    Public Sub Ini_Dr(ByVal dr As DataRow)
        ' The list has no spaces, so splitting at commas yields the 27 column names exactly as
        ' spelled in the constants.
        For Each F As String In s_FSum_C.Split(","c)
            ' The Contains test lets the method serve tables that carry only some of the columns.
            ' AndAlso skips the dr(F) read, which would throw ArgumentException for a missing
            ' column. For example, WMRi_Get_ByPs_Only_Qty_Edit returns 15 of the 27. In one of its
            ' rows with Inv_lm DBNull and In_Qty 5, Inv_lm becomes 0, In_Qty stays 5, and
            ' PurIn_Qty is skipped. Only DBNull is replaced; zeros and negatives are kept.
            If dr.Table.Columns.Contains(F) AndAlso IsDBNull(dr(F)) Then dr(F) = 0
        Next
    End Sub
End Class
