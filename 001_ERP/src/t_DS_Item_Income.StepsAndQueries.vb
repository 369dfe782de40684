''' <summary>
''' The rest of t_DS_Item_Income: steps stamped with the signed-in user (ERP_RALDATEC.theRole)
''' and queries over a period (DateOption, whose dates Bu gives).
''' </summary>
Partial Public Class t_DS_Item_Income
    ''' <summary>
    ''' Hands the delivery to incoming inspection: the logistics acceptance is recorded (by the
    ''' signed-in user, now) and the status becomes 待检验; a record already accepted keeps its status.
    ''' </summary>
    Public Sub Commit_To_Check()
        If Not f_DII_Logis_Accept Then
            f_DII_Logis_Accept = True
            f_DII_Logis_Accept_By_Who = ERP_RALDATEC.theRole.HR_ID
            f_DII_Logis_Accept_By_Who_Name = ERP_RALDATEC.theRole.HR_Name
            Dim N As Date = DC.Get_Db_Now()
            f_DII_Logis_Accept_Date = N.Date
            f_DII_Logis_Accept_Time = N
            DII_Status = t_DS_Item_Income_Status.enDII_Status.待检验
        End If
        Update_DirtyCols()
    End Sub
    ''' <summary>Marks the record deleted by the signed-in user, now (the caller saves it).</summary>
    Public Sub Fill_Delete_Info()
        f_Deleted = True
        f_Deleted_By_Who = ERP_RALDATEC.theRole.HR_ID
        f_Deleted_Time = DC.Get_Db_Now()
    End Sub
    ''' <summary>
    ''' Deletes a delivery that logistics started (an outside repair sent out): the record is
    ''' marked deleted by the signed-in user, and its boxes leave the box lists (their lines are
    ''' removed), in one transaction.
    ''' </summary>
    Public Sub op_DSII_Insert_Logis_Initiate_Delete()
        Dim mop As New Op(0, "op_DSII_Insert_Logis_Initiate_Delete", False, False, "")
        Try
            Fill_Delete_Info()
            Update_DirtyCols(mop)
            mop.Delete("DS_Item_Income_Item", c_DII_ID, IDValue)
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            Throw
        End Try
    End Sub

#Region "Queries by date"
    ''' <summary>The query limited to deliveries whose Col falls in the range of Dop (Bu.Query_Date_Start / _End).</summary>
    Private Shared Function In_Period(Query As DII_Query, Col As String, Dop As DateOption) As DII_Query
        Dim S As Date = Bu.Query_Date_Start(Dop, Today)
        Dim E As Date = Bu.Query_Date_End(Dop, Today)
        If S <= #1/1/1900# AndAlso E >= #12/31/9999# Then Return Query
        Return Query.Dates(Col, S, E)
    End Function

    ''' <summary>Deliveries in status St sent in the period Dop whose text matches Filter.</summary>
    Public Shared Function dtLoadProcessingDII_State(St As t_DS_Item_Income_Status.enDII_Status, Dop As DateOption, Filter As String) As DataTable
        Return In_Period(Q.Status(St), "D.DII_Date", Dop).Filter(Filter).List
    End Function
    ''' <summary>The same, limited to the given ways of coming in.</summary>
    Public Shared Function dtLoadProcessingDII_State(Cases As List(Of t_DS_Item_Income_Case.enWSS_Case), St As t_DS_Item_Income_Status.enDII_Status, Dop As DateOption, Filter As String) As DataTable
        Return In_Period(Q.Status(St).Cases(Cases?.ToArray), "D.DII_Date", Dop).Filter(Filter).List
    End Function

    ''' <summary>Deliveries waiting for inspection, sent in the period Dop, matching Filter.</summary>
    Public Shared Function dtGetProcessingDII_IQC(Dop As DateOption, Filter As String) As DataTable
        Return In_Period(Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验), "D.DII_Date", Dop).Filter(Filter).List
    End Function
    Public Shared Function dtGetProcessingDII_IQC_Supplier(Dop As DateOption, Filter As String) As DataTable
        Return In_Period(Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验).Cases(Cases_Supplier), "D.DII_Date", Dop).Filter(Filter).List
    End Function
    Public Shared Function dtGetProcessingDII_IQC_Inner(Dop As DateOption, Filter As String) As DataTable
        Return In_Period(Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验).Cases(Cases_Inner), "D.DII_Date", Dop).Filter(Filter).List
    End Function
    ''' <summary>Supplier deliveries not yet handed to inspection, sent in the period Dop, matching Filter.</summary>
    Public Shared Function dtGetProcessingDII_BeforeIQC_Supplier(Dop As DateOption, Filter As String) As DataTable
        Return In_Period(Q.Status(t_DS_Item_Income_Status.enDII_Status.waitIncomeN).Cases(Cases_Supplier), "D.DII_Date", Dop).Filter(Filter).List
    End Function

    ''' <summary>
    ''' The deliveries a role works on (Logis_Role: the receiving point those not accepted yet,
    ''' inspection those waiting for it, the warehouse those to put in stock, the sender those
    ''' waiting to be shipped, the supplier those it sent and that are not accepted).
    ''' </summary>
    Private Shared Function For_Role(Role As Logis_Role) As DII_Query
        Select Case Role
            Case Logis_Role.Logistics
                Return Q.Status(t_DS_Item_Income_Status.enDII_Status.waitIncomeN)
            Case Logis_Role.IQC
                Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待检验)
            Case Logis_Role.Receiver, Logis_Role.SHBWH
                Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待入库, t_DS_Item_Income_Status.enDII_Status.部分入库)
            Case Logis_Role.Sender
                Return Q.Status(t_DS_Item_Income_Status.enDII_Status.待发运完毕)
            Case Logis_Role.供应商
                Return Q.Status(t_DS_Item_Income_Status.enDII_Status.waitIncomeN).Add("IsNull(D.DII_Commited_BySupplier,0)=1")
        End Select
        Return Q()
    End Function
    ''' <summary>Deliveries of the role's step, of the given ways of coming in, sent in the period Dop, matching Filter.</summary>
    Public Shared Function dtLoadProcessingDII_ArriveDate(Cases As List(Of t_DS_Item_Income_Case.enWSS_Case), Role As Logis_Role, Dop As DateOption, Filter As String) As DataTable
        Return In_Period(For_Role(Role).Cases(Cases?.ToArray), "D.DII_Date", Dop).Filter(Filter).List
    End Function
    ''' <summary>Deliveries of the role's step accepted at the receiving point in the period Dop, matching Filter.</summary>
    Public Shared Function dtLoadProcessingDII_IncomeDate(Role As Logis_Role, Dop As DateOption, Filter As String) As DataTable
        Return In_Period(For_Role(Role), "D.DII_Logis_Accept_Date", Dop).Filter(Filter).List
    End Function
#End Region

    ''' <summary>The deliveries of the IDs in IDList, in DII_ID order (IDs without a record are left out).</summary>
    Public Function ListMe(IDList As List(Of Long)) As List(Of t_DS_Item_Income)
        Dim LI As New List(Of t_DS_Item_Income)
        Dim dt = SmartQuery("*", IDList)
        For i = 0 To dt.Rows.Count - 1
            LI.Add(New t_DS_Item_Income(dt.Rows(i)))
        Next
        Return LI.OrderBy(Function(x) x.IDValue).ToList
    End Function
End Class
