''' <summary>
''' Table: SO_Need_Plan_Month. The need plan of an outside warehouse (AW_ID) and unit (Bu_ID) for one month
''' (Plan_Year, Plan_Month): its product rows are SO_Need_Plan rows. A released plan is no longer edited; a deleted one
''' is kept, flagged.
''' </summary>
Public Class t_SO_Need_Plan_Month
    Inherits BaseTable

    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Plan_Year As String = "Plan_Year"
    Public Const c_Plan_Month As String = "Plan_Month"
    Public Const c_Released As String = "Released"
    Public Const c_Deleted As String = "Deleted"
    Public Const c_Editor As String = "Editor"
    Public Const c_Editor_Name As String = "Editor_Name"
    Public Const c_Create_Time As String = "Create_Time"

    Private Shared ReadOnly mIDCol As String = "SOPM_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "sopm_id", "company_id", "aw_id", "bu_id", "plan_year", "plan_month", "released", "deleted", "editor", "editor_name", "create_time"
        })
    Dim mTable As String = "SO_Need_Plan_Month"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to SO_Need_Plan_Month.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "SO_Need_Plan_Month"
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

    Public Property f_Plan_Month() As Integer
        Get
            Return GetValue(c_Plan_Month)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Plan_Month, Value)
            NewDirtyCol(c_Plan_Month)
        End Set
    End Property
    Public Property f_Released() As Boolean
        Get
            Return GetValue(c_Released)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Released, Value)
            NewDirtyCol(c_Released)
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

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

    ''' <summary>
    ''' The plan of outside warehouse AW and unit B for the month of D that is not deleted; Nothing when none.
    ''' </summary>
    Public Shared Function Get_MonthPlan(ByVal AW As t_Awarehouse, ByVal B As Bu, ByVal D As Date) As t_SO_Need_Plan_Month
        Dim dr As DataRow = ERP_Sql.PRow("Select Top 1 * From SO_Need_Plan_Month Where AW_ID=@p0 And Bu_ID=@p1 And Plan_Year=@p2 And Plan_Month=@p3" &
                                         " And Isnull(Deleted,0)=0 Order By SOPM_ID Desc", AW.IDValue, B.ID, D.Year, D.Month)
        If dr Is Nothing Then Return Nothing
        Return New t_SO_Need_Plan_Month(dr)
    End Function

    ''' <summary>
    ''' Makes the plan of AW and unit B for the month of D, not released, with one row per facility the warehouse
    ''' serves (CF_AW) and version the unit sold it in the three months before the plan month (program order from
    ''' Cu_PM and PM_PD), then recalculates it from Book (Plan_Recal).
    ''' </summary>
    Public Shared Function Create_MonthPlan(ByVal AW As t_Awarehouse, ByVal B As Bu, ByVal Book As Ac_Book, ByVal D As Date) As t_SO_Need_Plan_Month
        Dim MP As New t_SO_Need_Plan_Month
        MP.SetValue_Dirty(c_Company_ID, B.Company.ID)
        MP.SetValue_Dirty(c_AW_ID, AW.IDValue)
        MP.SetValue_Dirty(c_Bu_ID, B.ID)
        MP.SetValue_Dirty(c_Plan_Year, D.Year)
        MP.f_Plan_Month = D.Month
        MP.f_Released = False
        MP.f_Deleted = False
        MP.SetValue_Dirty(c_Editor, ERP_RALDATEC.theRole.HR_ID)
        MP.SetValue_Dirty(c_Editor_Name, ERP_RALDATEC.theRole.HR_Name)
        MP.SetValue_Dirty(c_Create_Time, DC.Get_Db_Now_ByLocal())
        Dim First As New Date(D.Year, D.Month, 1)
        Dim dt As DataTable = ERP_Sql.PTable("Select Sale_Value.CF_ID, Max(Isnull(Sale_Value.Program_ID,0)) As Program_ID, Sale_Value.Product_ID, Sale_Value.PS_ID," &
                                             " Max(Isnull(Cu_PM.CF_PM_NO,0)) As CF_PM_NO, Max(Isnull(PM_PD.No,0)) As No From Sale_Value" &
                                             " Left Join Cu_PM On Cu_PM.CF_ID=Sale_Value.CF_ID And Cu_PM.Program_ID=Sale_Value.Program_ID" &
                                             " Left Join PM_PD On PM_PD.Program_ID=Sale_Value.Program_ID And PM_PD.Product_ID=Sale_Value.Product_ID" &
                                             " Where Sale_Value.Bu_ID=@p0 And Sale_Value.CF_ID In (Select CF_ID From CF_AW Where AW_ID=@p1)" &
                                             " And Sale_Value.S_Date>=@p2 And Sale_Value.S_Date<@p3 And Isnull(Sale_Value.PS_ID,0)>0" &
                                             " Group By Sale_Value.CF_ID, Sale_Value.Product_ID, Sale_Value.PS_ID",
                                             B.ID, AW.IDValue, First.AddMonths(-3), First)
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "新建要货计划", True, True, "")
            MP.Insert(mop)
            For Each r As DataRow In dt.Rows
                Dim P As New t_SO_Need_Plan
                P.f_SOPM_ID = MP.IDValue
                P.f_CF_ID = CInt(r("CF_ID"))
                P.f_Program_ID = CInt(r("Program_ID"))
                P.f_CF_PM_NO = CInt(r("CF_PM_NO"))
                P.f_Product_ID = CInt(DC.Isnull(r("Product_ID"), 0))
                P.f_PS_ID = CInt(r("PS_ID"))
                P.f_No = CInt(r("No"))
                P.f_Deleted = False
                P.Insert(mop)
            Next
            mop.Commit()
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("新建要货计划失败：" & ex.Message)
            Return Nothing
        End Try
        MP.Plan_Recal(Book)
        Return MP
    End Function

    ''' <summary>
    ''' The product rows of plan MP as the plan page shows them: facility, program, product and version with the
    ''' stock (客户库存), this month's use so far (ThisMonthUse), the entered figures and a 当月客户用量 column
    ''' (the page sets its expression), ordered by facility, program order and product order.
    ''' </summary>
    Public Shared Function Load_SO_Need_Plan_Month(ByVal MP As t_SO_Need_Plan_Month) As DataTable
        Return ERP_Sql.PTable("Select P.SOP_ID, P.CF_ID, P.Program_ID, P.Product_ID, P.No, Customer_Facility.CF_Chinese_Name As 客户," &
                              " Program.Program_Name As 项目, P.PS_ID, Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称," &
                              " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version As 版本, P.InvQty As 客户库存, P.ThisMonthUse," &
                              " Convert(decimal(18,4),0) As 当月客户用量, P.FutureUse As [21-30日预估提去], P.NextMonthPredict As 下月客户订单," &
                              " P.NextMonthSuggest As 下月建议订单, P.Remark As 备注" &
                              " From SO_Need_Plan As P Left Join Customer_Facility On Customer_Facility.CF_ID=P.CF_ID" &
                              " Left Join Program On Program.Program_ID=P.Program_ID Left Join Product On Product.Product_ID=P.Product_ID" &
                              " Left Join PS_Version On PS_Version.PS_ID=P.PS_ID" &
                              " Where P.SOPM_ID=@p0 And Isnull(P.Deleted,0)=0 Order By P.CF_ID, P.CF_PM_NO, P.No, P.SOP_ID", MP.IDValue)
    End Function

    ''' <summary>
    ''' Adds a product row (facility, program and its order, product, version, product order) to the plan and
    ''' returns it; Nothing, with a message, when the plan already has that facility and version.
    ''' </summary>
    Public Function Insert_Product(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal CF_PM_NO As Integer, ByVal Product_ID As Integer,
                                   ByVal PS_ID As Integer, ByVal No As Integer) As t_SO_Need_Plan_Product
        Dim r As DataRow = ERP_Sql.PRow("Select Count(*) As N From SO_Need_Plan Where SOPM_ID=@p0 And CF_ID=@p1 And PS_ID=@p2 And Isnull(Deleted,0)=0", IDValue, CF_ID, PS_ID)
        If r IsNot Nothing AndAlso CInt(r("N")) > 0 Then
            MsgBox("要货计划中已经有该客户的这个产品版本。")
            Return Nothing
        End If
        Dim P As New t_SO_Need_Plan_Product
        P.f_SOPM_ID = IDValue
        P.f_CF_ID = CF_ID
        P.f_Program_ID = Program_ID
        P.f_CF_PM_NO = CF_PM_NO
        P.f_Product_ID = Product_ID
        P.f_PS_ID = PS_ID
        P.f_No = No
        P.f_Deleted = False
        P.f_LastUpdateTime = DC.Get_Db_Now_ByLocal()
        P.Insert()
        Return P
    End Function

    ''' <summary>
    ''' Flags the product rows SOP_IDs of this plan as deleted.
    ''' </summary>
    Public Sub Remove_Products(ByVal SOP_IDs As List(Of Long))
        If SOP_IDs Is Nothing OrElse SOP_IDs.Count = 0 Then Exit Sub
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "要货计划移除产品", True, True, "")
            For Each ID As Long In SOP_IDs
                Dim P As New t_SO_Need_Plan(ID)
                If P.IDValue <= 0 OrElse P.f_SOPM_ID <> IDValue Then Continue For
                P.f_Deleted = True
                P.f_LastUpdateTime = DC.Get_Db_Now_ByLocal()
                P.Update_DirtyCols(mop)
            Next
            mop.Commit()
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("移除失败：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates every product row of the plan: the good stock at the customer now (Book.Get_SO_Inv_Good) and
    ''' what the unit sold the facility of that version from the 1st to the 20th of the month before the plan month
    ''' (ThisMonthUse, signed by Ac_IO).
    ''' </summary>
    Public Sub Plan_Recal(ByVal Book As Ac_Book)
        Dim PM As New Date(CInt(GetValue(c_Plan_Year)), f_Plan_Month, 1)
        Dim SD As Date = PM.AddMonths(-1)
        Dim ED As Date = SD.AddDays(20)
        Dim dt As DataTable = ERP_Sql.PTable("Select * From SO_Need_Plan Where SOPM_ID=@p0 And Isnull(Deleted,0)=0", IDValue)
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "要货计划重算", True, True, "")
            For Each r As DataRow In dt.Rows
                Dim P As New t_SO_Need_Plan(r)
                P.f_InvQty = Book.Get_SO_Inv_Good(P.f_CF_ID, P.f_PS_ID)
                Dim U As DataRow = ERP_Sql.PRow("Select Isnull(Sum(Ac_IO*S_Qty),0) As Q From Sale_Value Where Bu_ID=@p0 And CF_ID=@p1 And PS_ID=@p2" &
                                                " And S_Date>=@p3 And S_Date<@p4", CInt(GetValue(c_Bu_ID)), P.f_CF_ID, P.f_PS_ID, SD, ED)
                P.f_ThisMonthUse = CDec(U("Q"))
                P.f_LastUpdateTime = DC.Get_Db_Now_ByLocal()
                P.Update_DirtyCols(mop)
            Next
            mop.Commit()
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("要货计划重算失败：" & ex.Message)
        End Try
    End Sub
End Class
