''' <summary>
''' Table: SO_Need_Plan. One product row (facility CF_ID, program, product, parts-list version PS_ID) of a monthly
''' need plan of an outside warehouse (SO_Need_Plan_Month, SOPM_ID): the good stock at the customer (InvQty) and what
''' the customer took this month up to the 20th (ThisMonthUse), both recalculated from the books, and what the sale office
''' enters: the estimate for the 21st to the end of the month (FutureUse), the customer's order for next month
''' (NextMonthPredict), the order it suggests (NextMonthSuggest) and a remark. No and CF_PM_NO give the row's order.
''' </summary>
Public Class t_SO_Need_Plan
    Inherits BaseTable

    ''' <summary>
    ''' SOPM_ID links the row to its plan in SO_Need_Plan_Month. Create_MonthPlan sets it from the
    ''' plan's IDValue only after the plan itself has been inserted.
    ''' </summary>
    Public Const c_SOPM_ID As String = "SOPM_ID"
    Public Const c_CF_ID As String = "CF_ID"
    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_CF_PM_NO As String = "CF_PM_NO"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    ''' <summary>
    ''' Create_MonthPlan fills No and CF_PM_NO from Max(Isnull(...,0)). A row with no Cu_PM or PM_PD
    ''' entry therefore gets 0 and sorts ahead of numbered rows of its facility.
    ''' </summary>
    Public Const c_No As String = "No"
    ''' <summary>
    ''' InvQty, ThisMonthUse and LastUpdateTime are the only columns Plan_Recal sets. FutureUse,
    ''' NextMonthPredict, NextMonthSuggest and Remark keep what was entered.
    ''' </summary>
    Public Const c_InvQty As String = "InvQty"
    Public Const c_ThisMonthUse As String = "ThisMonthUse"
    Public Const c_FutureUse As String = "FutureUse"
    Public Const c_NextMonthPredict As String = "NextMonthPredict"
    Public Const c_NextMonthSuggest As String = "NextMonthSuggest"
    Public Const c_Remark As String = "Remark"
    ''' <summary>
    ''' Rows are never removed; Remove_Products sets this flag instead. The plan queries filter on
    ''' Isnull(Deleted,0)=0, so a Null flag counts as not deleted.
    ''' </summary>
    Public Const c_Deleted As String = "Deleted"
    Public Const c_LastUpdateTime As String = "LastUpdateTime"

    ''' <summary>
    ''' The key SOP_ID has no c_ constant or f_ property; callers read it through IDValue, as
    ''' Remove_Products does.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = "SOP_ID"
    ''' <summary>
    ''' Lower-case and in table order. No enum indexes this class, so the order matters only to code
    ''' reading Cols.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "sop_id", "sopm_id", "cf_id", "program_id", "cf_pm_no", "product_id", "ps_id", "no", "invqty", "thismonthuse", "futureuse", "nextmonthpredict", "nextmonthsuggest", "remark", "deleted", "lastupdatetime"
        })
    Dim mTable As String = "SO_Need_Plan"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to SO_Need_Plan.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Because a Nothing string equals "", the fallback also applies while mTable is not
            ' yet initialised.
            If mTable = "" Then mTable = "SO_Need_Plan"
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
    ''' Typed Long to match the plan's IDValue, whereas the other reference columns here are
    ''' Integer.
    ''' </summary>
    Public Property f_SOPM_ID() As Long
        Get
            Return GetValue(c_SOPM_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SOPM_ID, Value)
            NewDirtyCol(c_SOPM_ID)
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
    Public Property f_Program_ID() As Integer
        Get
            Return GetValue(c_Program_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Program_ID, Value)
            NewDirtyCol(c_Program_ID)
        End Set
    End Property
    ''' <summary>
    ''' Facility program order taken from Cu_PM. Load_SO_Need_Plan_Month sorts by CF_ID, then this
    ''' column, then No, then SOP_ID.
    ''' </summary>
    Public Property f_CF_PM_NO() As Integer
        Get
            Return GetValue(c_CF_PM_NO)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_PM_NO, Value)
            NewDirtyCol(c_CF_PM_NO)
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
    ''' <summary>
    ''' Create_MonthPlan takes only sales with PS_ID &gt; 0. Insert_Product refuses a second live
    ''' row with the same CF_ID and PS_ID in one plan.
    ''' </summary>
    Public Property f_PS_ID() As Integer
        Get
            Return GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    Public Property f_No() As Integer
        Get
            Return GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_No, Value)
            NewDirtyCol(c_No)
        End Set
    End Property
    Public Property f_InvQty() As Decimal
        Get
            Return GetValue(c_InvQty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InvQty, Value)
            NewDirtyCol(c_InvQty)
        End Set
    End Property
    ''' <summary>
    ''' Plan_Recal sums Ac_IO*S_Qty over a fixed window. For plan month 5 the window runs from the
    ''' 1st of month 4 up to, but not including, the 21st of month 4, and a sale with Ac_IO of -1
    ''' lowers the total.
    ''' </summary>
    Public Property f_ThisMonthUse() As Decimal
        Get
            Return GetValue(c_ThisMonthUse)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_ThisMonthUse, Value)
            NewDirtyCol(c_ThisMonthUse)
        End Set
    End Property
    Public Property f_FutureUse() As Decimal
        Get
            Return GetValue(c_FutureUse)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_FutureUse, Value)
            NewDirtyCol(c_FutureUse)
        End Set
    End Property
    Public Property f_NextMonthPredict() As Decimal
        Get
            Return GetValue(c_NextMonthPredict)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_NextMonthPredict, Value)
            NewDirtyCol(c_NextMonthPredict)
        End Set
    End Property
    Public Property f_NextMonthSuggest() As Decimal
        Get
            Return GetValue(c_NextMonthSuggest)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_NextMonthSuggest, Value)
            NewDirtyCol(c_NextMonthSuggest)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property
    Public Property f_Deleted() As Boolean
        Get
            Return GetValue(c_Deleted)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Deleted, Value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property
    ''' <summary>
    ''' Set from DC.Get_Db_Now_ByLocal when a row is added, removed or recalculated.
    ''' Create_MonthPlan leaves it unset on the rows it inserts, until its own Plan_Recal call fills
    ''' it.
    ''' </summary>
    Public Property f_LastUpdateTime() As Date
        Get
            Return GetValue(c_LastUpdateTime)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_LastUpdateTime, Value)
            NewDirtyCol(c_LastUpdateTime)
        End Set
    End Property

#Region "Constructors"
    ''' <summary>
    ''' Create_MonthPlan fills a new instance's columns and then inserts it under the shared Op.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Remove_Products loads by key. It skips any row whose IDValue is not positive or whose
    ''' SOPM_ID belongs to another plan.
    ''' </summary>
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

    ''' <summary>
    ''' Plan_Recal wraps each Select * row and then sets only the recalculated columns before
    ''' updating.
    ''' </summary>
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region
End Class
