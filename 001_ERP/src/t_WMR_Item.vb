Imports DataControl

''' <summary>
''' Table: WMR_Item (t_WMR_Item). One item's line of a warehouse financial monthly report (WMR):
''' opening stock, the month's ins and outs by kind and the closing stock, in quantity, price and
''' value, and the year-to-date totals.
''' </summary>
Public Class t_WMR_Item
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_WMR_Item
        ''' <summary>
        ''' e_WRI_ID through e_IV_ID (values 0 to 3) are the key columns. e_Inv_lm (4) through
        ''' e_Remark (38) is the range Figure_Cols walks, so moving a member into or out of that
        ''' range changes which columns WMR_Edit selects.
        ''' </summary>
        e_WRI_ID
        e_WR_ID
        e_Item_ID
        e_IV_ID
        e_Inv_lm
        e_PurIn_Qty
        e_ManuIn_Qty
        e_OtherIn_Qty
        e_In_Qty
        e_Out_Inside
        e_Out_Outside
        e_Out_Sample
        e_Out_Other
        e_Out_Qty
        e_Inv_Qty
        e_Y_ManuIn_Qty
        e_Y_OtherIn_Qty
        e_Y_IN
        e_Y_Out
        ''' <summary>
        ''' From e_P_LM (19) to e_Y_Out_V (37) the members match s_FDot2 one for one, and e_Inv_lm
        ''' (4) to e_Y_Out (18) match s_FDot4. The enum thus splits the figures into quantities and
        ''' prices/values at index 19.
        ''' </summary>
        e_P_LM
        e_V_LM
        e_ManuIn_V
        e_OtherIn_V
        e_In_P
        e_In_V
        e_Out_Inside_V
        e_Out_Outside_V
        e_Out_Sample_V
        e_Out_Other_V
        e_Out_V
        e_P
        e_Inv_V
        e_P2
        e_Inv_V2
        e_Y_ManuIn_V
        e_Y_OtherIn_V
        e_Y_In_V
        e_Y_Out_V
        e_Remark
    End Enum

    ''' <summary>
    ''' Each c_ constant is spelled exactly as in cl_Field. Figure_Cols takes names by position from
    ''' cl_Field, not from these constants or from mCols.
    ''' </summary>
    Public Const c_WRI_ID As String = "WRI_ID"
    Public Const c_WR_ID As String = "WR_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    ''' <summary>
    ''' Inv_lm is spelled with a lower-case lm, unlike P_LM and V_LM. WMR_Edit puts the cl_Field
    ''' spelling straight into its SQL and its Fields list.
    ''' </summary>
    Public Const c_Inv_lm As String = "Inv_lm"
    Public Const c_PurIn_Qty As String = "PurIn_Qty"
    Public Const c_ManuIn_Qty As String = "ManuIn_Qty"
    Public Const c_OtherIn_Qty As String = "OtherIn_Qty"
    Public Const c_In_Qty As String = "In_Qty"
    Public Const c_Out_Inside As String = "Out_Inside"
    Public Const c_Out_Outside As String = "Out_Outside"
    Public Const c_Out_Sample As String = "Out_Sample"
    Public Const c_Out_Other As String = "Out_Other"
    Public Const c_Out_Qty As String = "Out_Qty"
    Public Const c_Inv_Qty As String = "Inv_Qty"
    Public Const c_Y_ManuIn_Qty As String = "Y_ManuIn_Qty"
    Public Const c_Y_OtherIn_Qty As String = "Y_OtherIn_Qty"
    Public Const c_Y_IN As String = "Y_IN"
    Public Const c_Y_Out As String = "Y_Out"
    Public Const c_P_LM As String = "P_LM"
    Public Const c_V_LM As String = "V_LM"
    Public Const c_ManuIn_V As String = "ManuIn_V"
    Public Const c_OtherIn_V As String = "OtherIn_V"
    Public Const c_In_P As String = "In_P"
    Public Const c_In_V As String = "In_V"
    Public Const c_Out_Inside_V As String = "Out_Inside_V"
    Public Const c_Out_Outside_V As String = "Out_Outside_V"
    Public Const c_Out_Sample_V As String = "Out_Sample_V"
    Public Const c_Out_Other_V As String = "Out_Other_V"
    Public Const c_Out_V As String = "Out_V"
    Public Const c_P As String = "P"
    Public Const c_Inv_V As String = "Inv_V"
    Public Const c_P2 As String = "P2"
    Public Const c_Inv_V2 As String = "Inv_V2"
    Public Const c_Y_ManuIn_V As String = "Y_ManuIn_V"
    Public Const c_Y_OtherIn_V As String = "Y_OtherIn_V"
    Public Const c_Y_In_V As String = "Y_In_V"
    Public Const c_Y_Out_V As String = "Y_Out_V"
    Public Const c_Remark As String = "Remark"

    ''' <summary>
    ''' Split on commas, this gives 39 names whose positions equal the en_WMR_Item values: index 4
    ''' is Inv_lm and index 38 is Remark. Figure_Cols depends on that, so this string, the enum and
    ''' mCols must keep the same order.
    ''' </summary>
    Public Const cl_Field As String = "WRI_ID,WR_ID,Item_ID,IV_ID,Inv_lm,PurIn_Qty,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,P_LM,V_LM,ManuIn_V,OtherIn_V,In_P,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,P,Inv_V,P2,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V,Remark"
    Public Const cl_Field_C As String = "WRI_ID,WR_ID,Item_ID,IV_ID,Inv_lm,PurIn_Qty,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,P_LM,V_LM,ManuIn_V,OtherIn_V,In_P,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,P,Inv_V,P2,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V,Remark"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "WMR_Item"

    ''' <summary>
    ''' These are shared by all instances: IDCol and Cols return these same objects. WRI_ID is the
    ''' key of a line, while WR_ID is the column WMR_Edit filters on to find the lines of one WMR.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_WRI_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "wri_id", "wr_id", "item_id", "iv_id", "inv_lm", "purin_qty", "manuin_qty", "otherin_qty", "in_qty", "out_inside", "out_outside", "out_sample", "out_other", "out_qty", "inv_qty", "y_manuin_qty", "y_otherin_qty", "y_in", "y_out", "p_lm", "v_lm", "manuin_v", "otherin_v", "in_p", "in_v", "out_inside_v", "out_outside_v", "out_sample_v", "out_other_v", "out_v", "p", "inv_v", "p2", "inv_v2", "y_manuin_v", "y_otherin_v", "y_in_v", "y_out_v", "remark"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' Lists the 19 price and value columns, P_LM to Y_Out_V. FormatDgv gives the _C copy the
    ''' two-decimal pattern.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return "P_LM,V_LM,ManuIn_V,OtherIn_V,In_P,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,P,Inv_V,P2,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return "P_LM,V_LM,ManuIn_V,OtherIn_V,In_P,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,P,Inv_V,P2,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V"
        End Get
    End Property
    ''' <summary>
    ''' Lists the 15 quantity columns, Inv_lm to Y_Out, which FormatDgv shows with up to four
    ''' decimals. PurIn_Qty is in this list even though it is not in s_FSum.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return "Inv_lm,PurIn_Qty,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return "Inv_lm,PurIn_Qty,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out"
        End Get
    End Property
    ''' <summary>
    ''' No column of a line uses the ten-decimal lists.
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
    ''' Leaves out PurIn_Qty and the four price columns P_LM, In_P, P and P2, giving 29 names.
    ''' Ini_Dr zero-fills only these, so the left-out columns of a new row stay DBNull.
    ''' </summary>
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return "Inv_lm,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,V_LM,ManuIn_V,OtherIn_V,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,Inv_V,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "Inv_lm,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,V_LM,ManuIn_V,OtherIn_V,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,Inv_V,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V"
        End Get
    End Property
    ''' <summary>
    ''' Repeats cl_Field: all 39 columns, including the keys and Remark.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "WRI_ID,WR_ID,Item_ID,IV_ID,Inv_lm,PurIn_Qty,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,P_LM,V_LM,ManuIn_V,OtherIn_V,In_P,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,P,Inv_V,P2,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V,Remark"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "WRI_ID,WR_ID,Item_ID,IV_ID,Inv_lm,PurIn_Qty,ManuIn_Qty,OtherIn_Qty,In_Qty,Out_Inside,Out_Outside,Out_Sample,Out_Other,Out_Qty,Inv_Qty,Y_ManuIn_Qty,Y_OtherIn_Qty,Y_IN,Y_Out,P_LM,V_LM,ManuIn_V,OtherIn_V,In_P,In_V,Out_Inside_V,Out_Outside_V,Out_Sample_V,Out_Other_V,Out_V,P,Inv_V,P2,Inv_V2,Y_ManuIn_V,Y_OtherIn_V,Y_In_V,Y_Out_V,Remark"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to WMR_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "WMR_Item"
            End If
            Return mTable
        End Get
    End Property

    ''' <summary>
    ''' WRI_ID is the key column; WMR_Edit exposes it as RowID.
    ''' </summary>
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared list itself, not a copy.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' The enum value is the index into the lower-case list, so GetColName(en_WMR_Item.e_Inv_lm)
    ''' returns "inv_lm" (index 4), whereas c_Inv_lm is "Inv_lm".
    ''' </summary>
    Public Function GetColName(index As en_WMR_Item) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' All 39 f_ properties follow one pattern: the getter reads GetValue with the c_ name, and the
    ''' setter calls SetValue and then NewDirtyCol with that name. The keys are Long (WRI_ID, WR_ID)
    ''' or Integer (Item_ID, IV_ID), the figures are Decimal and Remark is a String.
    ''' </summary>
    Public Property f_WRI_ID() As Long
        Get
            Return GetValue(c_WRI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_WRI_ID, Value)
            NewDirtyCol(c_WRI_ID)
        End Set
    End Property
    Public Property f_WR_ID() As Long
        Get
            Return GetValue(c_WR_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_WR_ID, Value)
            NewDirtyCol(c_WR_ID)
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
    ''' <summary>
    ''' The properties from f_Inv_lm to f_Y_Out are the s_FDot4 quantity columns.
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
    ''' <summary>
    ''' PurIn_Qty is the one quantity missing from s_FSum. Unlike the other quantities, Ini_Dr does
    ''' not set it to 0 on a new row.
    ''' </summary>
    Public Property f_PurIn_Qty() As Decimal
        Get
            Return GetValue(c_PurIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_PurIn_Qty, Value)
            NewDirtyCol(c_PurIn_Qty)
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
    Public Property f_OtherIn_Qty() As Decimal
        Get
            Return GetValue(c_OtherIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_OtherIn_Qty, Value)
            NewDirtyCol(c_OtherIn_Qty)
        End Set
    End Property
    Public Property f_In_Qty() As Decimal
        Get
            Return GetValue(c_In_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_In_Qty, Value)
            NewDirtyCol(c_In_Qty)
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
    Public Property f_Out_Qty() As Decimal
        Get
            Return GetValue(c_Out_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Qty, Value)
            NewDirtyCol(c_Out_Qty)
        End Set
    End Property
    Public Property f_Inv_Qty() As Decimal
        Get
            Return GetValue(c_Inv_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_Qty, Value)
            NewDirtyCol(c_Inv_Qty)
        End Set
    End Property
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
    ''' <summary>
    ''' From f_P_LM on, the properties are the s_FDot2 columns. P_LM, In_P, P and P2 are not in
    ''' s_FSum, so Ini_Dr leaves them empty on a new row.
    ''' </summary>
    Public Property f_P_LM() As Decimal
        Get
            Return GetValue(c_P_LM)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_P_LM, Value)
            NewDirtyCol(c_P_LM)
        End Set
    End Property
    Public Property f_V_LM() As Decimal
        Get
            Return GetValue(c_V_LM)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_V_LM, Value)
            NewDirtyCol(c_V_LM)
        End Set
    End Property
    Public Property f_ManuIn_V() As Decimal
        Get
            Return GetValue(c_ManuIn_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_ManuIn_V, Value)
            NewDirtyCol(c_ManuIn_V)
        End Set
    End Property
    Public Property f_OtherIn_V() As Decimal
        Get
            Return GetValue(c_OtherIn_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_OtherIn_V, Value)
            NewDirtyCol(c_OtherIn_V)
        End Set
    End Property
    ''' <summary>
    ''' In_P is formatted with two decimals but not summed or zero-filled, while In_V is both.
    ''' </summary>
    Public Property f_In_P() As Decimal
        Get
            Return GetValue(c_In_P)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_In_P, Value)
            NewDirtyCol(c_In_P)
        End Set
    End Property
    Public Property f_In_V() As Decimal
        Get
            Return GetValue(c_In_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_In_V, Value)
            NewDirtyCol(c_In_V)
        End Set
    End Property
    Public Property f_Out_Inside_V() As Decimal
        Get
            Return GetValue(c_Out_Inside_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Inside_V, Value)
            NewDirtyCol(c_Out_Inside_V)
        End Set
    End Property
    Public Property f_Out_Outside_V() As Decimal
        Get
            Return GetValue(c_Out_Outside_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Outside_V, Value)
            NewDirtyCol(c_Out_Outside_V)
        End Set
    End Property
    Public Property f_Out_Sample_V() As Decimal
        Get
            Return GetValue(c_Out_Sample_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Sample_V, Value)
            NewDirtyCol(c_Out_Sample_V)
        End Set
    End Property
    Public Property f_Out_Other_V() As Decimal
        Get
            Return GetValue(c_Out_Other_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_Other_V, Value)
            NewDirtyCol(c_Out_Other_V)
        End Set
    End Property
    Public Property f_Out_V() As Decimal
        Get
            Return GetValue(c_Out_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Out_V, Value)
            NewDirtyCol(c_Out_V)
        End Set
    End Property
    Public Property f_P() As Decimal
        Get
            Return GetValue(c_P)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_P, Value)
            NewDirtyCol(c_P)
        End Set
    End Property
    Public Property f_Inv_V() As Decimal
        Get
            Return GetValue(c_Inv_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_V, Value)
            NewDirtyCol(c_Inv_V)
        End Set
    End Property
    ''' <summary>
    ''' P2 and Inv_V2 are columns separate from P and Inv_V. Inv_V2 is in s_FSum and gets
    ''' zero-filled; P2 does not.
    ''' </summary>
    Public Property f_P2() As Decimal
        Get
            Return GetValue(c_P2)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_P2, Value)
            NewDirtyCol(c_P2)
        End Set
    End Property
    Public Property f_Inv_V2() As Decimal
        Get
            Return GetValue(c_Inv_V2)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_V2, Value)
            NewDirtyCol(c_Inv_V2)
        End Set
    End Property
    Public Property f_Y_ManuIn_V() As Decimal
        Get
            Return GetValue(c_Y_ManuIn_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_ManuIn_V, Value)
            NewDirtyCol(c_Y_ManuIn_V)
        End Set
    End Property
    Public Property f_Y_OtherIn_V() As Decimal
        Get
            Return GetValue(c_Y_OtherIn_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_OtherIn_V, Value)
            NewDirtyCol(c_Y_OtherIn_V)
        End Set
    End Property
    Public Property f_Y_In_V() As Decimal
        Get
            Return GetValue(c_Y_In_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_In_V, Value)
            NewDirtyCol(c_Y_In_V)
        End Set
    End Property
    Public Property f_Y_Out_V() As Decimal
        Get
            Return GetValue(c_Y_Out_V)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Y_Out_V, Value)
            NewDirtyCol(c_Y_Out_V)
        End Set
    End Property
    ''' <summary>
    ''' Remark is the only text column and the last enum member. It therefore ends the range
    ''' Figure_Cols returns and is among the columns WMR_Edit selects with the figures.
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
    ''' Each constructor except the last only forwards its arguments to the BaseTable constructor
    ''' with the same parameter list.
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
        MyBase.New()
        MyBase.Op = mop
    End Sub
#End Region

    ''' <summary>
    ''' The figure columns of a line (quantities, prices and values), in table order.
    ''' </summary>
    Friend Shared Function Figure_Cols() As List(Of String)
        ' A new list is built on each call, so a caller may change the result without affecting
        ' later calls.
        Dim L As New List(Of String)
        ' The enum bounds make the loop run from index 4 to 38, 35 passes, each taking the name at
        ' that position of cl_Field split on commas; for example, i = 19 yields "P_LM". Only
        ' position matters, so the names keep cl_Field's mixed case.
        For i As Integer = en_WMR_Item.e_Inv_lm To en_WMR_Item.e_Remark
            L.Add(cl_Field.Split(","c)(i))
        Next
        Return L
    End Function

    ''' <summary>
    ''' Formats the figure columns the grid shows: quantities with up to four decimals, prices and
    ''' values with up to two.
    ''' </summary>
    Public Sub FormatDgv(ByVal dgv As DataGridView)
        ' Quantities get a pattern with group separators, at least one integer digit and up to
        ' four optional decimals, so 1234.5 shows as 1,234.5, 0.12346 as 0.1235 and 3 as 3. The
        ' next line does the same with two decimals, so 12.3456 shows as 12.35.
        DataControl.AA.DV_Format_Columns(dgv, s_FDot4_C, "###,###,###,###,###,##0.####")
        DataControl.AA.DV_Format_Columns(dgv, s_FDot2_C, "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Sets every figure column of the new grid row dr that is still empty to 0, so that the sums
    ''' meet no empty value.
    ''' </summary>
    Public Sub Ini_Dr(ByVal dr As DataRow)
        ' Only the 29 names of s_FSum_C are visited. A name the row's table lacks is skipped, and
        ' AndAlso makes dr(F) be read only when the column exists, so rows of tables with fewer
        ' columns do not throw here.
        For Each F As String In s_FSum_C.Split(","c)
            ' Values already set, including 0 or negative ones, are left alone; only DBNull
            ' becomes 0. The Integer 0 is converted by the DataRow to the column's own type.
            If dr.Table.Columns.Contains(F) AndAlso IsDBNull(dr(F)) Then dr(F) = 0
        Next
    End Sub
End Class
