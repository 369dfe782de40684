' Wraps rows of the Sale_Value table: it supplies column lists and typed field accessors to the
' BaseTable machinery, and holds the routines that delete a sale and rebalance its invoice
' allocations in SV_CII. Force_Delete_OF_Ac_Sale picks the delete path from S_Invoice and Checked.
' The plain path clears the sale's link in its ledger table before deleting it. The invoiced path
' first moves the sale's SV_CII quantities onto other open sales with the same Bu_ID, PS_ID, CF_ID
' and price. Each delete runs inside one Op that is committed at the end or rolled back on any
' exception. The Update_Real_Invoiced family recomputes S_Real_Invoiced_Qty from SV_CII sums,
' either per row or in bulk SQL.
Imports DataControl
Imports DataControl.DC
Imports System.Collections.Generic

Partial Public Class t_sale_value
    Inherits BaseTable

#Region "Const"

#End Region
#Region "Units"
    ''' <summary>
    ''' s_FDot2 and s_FDot2_C return identical comma-separated column lists, as do the other
    ''' plain/_C pairs below, so an edit to one of a pair should be mirrored in the other.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return "CPOI_Qty,Delivery_Qty,Left_Qty,S_TaxRate"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return "CPOI_Qty,Delivery_Qty,Left_Qty,S_TaxRate"
        End Get
    End Property

    ''' <summary>
    ''' An empty string here means this group contains no columns.
    ''' </summary>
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
            Return "S_Price,S_Value,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return "S_Price,S_Value,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
        End Get
    End Property

    ''' <summary>
    ''' s_FSum is exactly the union of the s_FDot2 and s_FDot10 columns, listed in table order;
    ''' S_Qty is not in it.
    ''' </summary>
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return "CPOI_Qty,Delivery_Qty,Left_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "CPOI_Qty,Delivery_Qty,Left_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax"
        End Get
    End Property

    ''' <summary>
    ''' s_F is the full column list for the table, with SV_ID first.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "SV_ID,Customer_ID,CF_ID,CF_Name,CPO_ID,CPOI_ID,Item_ID,IV_ID,PS_ID,Program_ID,Product_ID,CPOI_Qty,Ac_Title_ID,Ac_IO,S_Date,Pallet_ID,Delivery_Qty,Left_Qty,S_Qty_Invoice,S_Invoice,S_Real_Invoiced_Qty,RID,S_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax,Invoice_Item_No,Invoice_Item_Name,Invoice_Item_Spec,Bu_ID,Company_ID,Ac_Book_ID,Ac_ID,RecDate,opDate,SID,SV_Remark,Delivery_ID,Currency,PayDate,Payed,Account_Sheet_Table,AW_ID,Editor,Editor_Name,Checked,Check_OP_Editor,Check_OP_Editor_Name,Check_OP_Time,Sub_Entity_ID,Sub_Entity_Name,IsTemp,SV_LotTable,SV_LotID"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "SV_ID,Customer_ID,CF_ID,CF_Name,CPO_ID,CPOI_ID,Item_ID,IV_ID,PS_ID,Program_ID,Product_ID,CPOI_Qty,Ac_Title_ID,Ac_IO,S_Date,Pallet_ID,Delivery_Qty,Left_Qty,S_Qty_Invoice,S_Invoice,S_Real_Invoiced_Qty,RID,S_Qty,S_Price,S_Value,S_TaxRate,S_PricePlusTax,S_ValuePlusTax,S_PriceTax,S_ValueTax,Invoice_Item_No,Invoice_Item_Name,Invoice_Item_Spec,Bu_ID,Company_ID,Ac_Book_ID,Ac_ID,RecDate,opDate,SID,SV_Remark,Delivery_ID,Currency,PayDate,Payed,Account_Sheet_Table,AW_ID,Editor,Editor_Name,Checked,Check_OP_Editor,Check_OP_Editor_Name,Check_OP_Time,Sub_Entity_ID,Sub_Entity_Name,IsTemp,SV_LotTable,SV_LotID"
        End Get
    End Property

    ''' <summary>
    ''' Both alias strings are empty, which matches IniFieldAlias having an empty body.
    ''' </summary>
    Public ReadOnly Property s_Field_With_Alias As String
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property s_Field_Alias As String
        Get
            Return ""
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Plain pass-through to the backing field; nothing is validated or defaulted here, unlike
    ''' Table.
    ''' </summary>
    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(value As String)
            mDefault_ConnectionString = value
        End Set
    End Property
    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(value As String)
            mDefault_DataBase = value
        End Set
    End Property
    ''' <summary>
    ''' Table falls back to "Sale_Value" whenever mTable is empty, so calling SetUserDefineTable("")
    ''' restores the default on the next read.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Sale_Value"
            End If
            Return mTable
        End Get
    End Property
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    Public Overrides ReadOnly Property Cols As System.Collections.Generic.List(Of String)
        Get
            Return mCols
        End Get
    End Property
    ''' <summary>
    ''' Uses the enum's numeric value as a position in Cols, so the enum order must match the order
    ''' of Cols.
    ''' </summary>
    Public Function GetColName(ByVal index As en_Sale_Value)
        Return Cols(index)
    End Function
    Public Sub SetUserDefineTable(ByVal UserDefineTableName As String)
        mTable = UserDefineTableName
    End Sub
    Public Overrides Sub IniFieldAlias()

    End Sub
#Region "Field Property Auto Generated."
    ''' <summary>
    ''' Each field property reads through GetValue with its c_ column key; each setter calls
    ''' SetValue and then passes the same key to NewDirtyCol.
    ''' </summary>
    Public Property f_SV_ID() As Integer
        Get
            Return GetValue(c_SV_ID)
        End Get
        Set(value As Integer)
            SetValue(c_SV_ID, value)
            NewDirtyCol(c_SV_ID)
        End Set
    End Property
    Public Property f_Customer_ID() As Integer
        Get
            Return GetValue(c_Customer_ID)
        End Get
        Set(value As Integer)
            SetValue(c_Customer_ID, value)
            NewDirtyCol(c_Customer_ID)
        End Set
    End Property
    Public Property f_CF_ID() As Integer
        Get
            Return GetValue(c_CF_ID)
        End Get
        Set(value As Integer)
            SetValue(c_CF_ID, value)
            NewDirtyCol(c_CF_ID)
        End Set
    End Property
    Public Property f_CF_Name() As String
        Get
            Return GetValue(c_CF_Name)
        End Get
        Set(value As String)
            SetValue(c_CF_Name, value)
            NewDirtyCol(c_CF_Name)
        End Set
    End Property
    Public Property f_CPO_ID() As Integer
        Get
            Return GetValue(c_CPO_ID)
        End Get
        Set(value As Integer)
            SetValue(c_CPO_ID, value)
            NewDirtyCol(c_CPO_ID)
        End Set
    End Property
    Public Property f_CPOI_ID() As Integer
        Get
            Return GetValue(c_CPOI_ID)
        End Get
        Set(value As Integer)
            SetValue(c_CPOI_ID, value)
            NewDirtyCol(c_CPOI_ID)
        End Set
    End Property
    Public Property f_Item_ID() As Integer
        Get
            Return GetValue(c_Item_ID)
        End Get
        Set(value As Integer)
            SetValue(c_Item_ID, value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return GetValue(c_IV_ID)
        End Get
        Set(value As Integer)
            SetValue(c_IV_ID, value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return GetValue(c_PS_ID)
        End Get
        Set(value As Integer)
            SetValue(c_PS_ID, value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    Public Property f_Program_ID() As Integer
        Get
            Return GetValue(c_Program_ID)
        End Get
        Set(value As Integer)
            SetValue(c_Program_ID, value)
            NewDirtyCol(c_Program_ID)
        End Set
    End Property
    Public Property f_Product_ID() As Integer
        Get
            Return GetValue(c_Product_ID)
        End Get
        Set(value As Integer)
            SetValue(c_Product_ID, value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_CPOI_Qty() As Decimal
        Get
            Return GetValue(c_CPOI_Qty)
        End Get
        Set(value As Decimal)
            SetValue(c_CPOI_Qty, value)
            NewDirtyCol(c_CPOI_Qty)
        End Set
    End Property
    Public Property f_Ac_Title_ID() As Long
        Get
            Return GetValue(c_Ac_Title_ID)
        End Get
        Set(value As Long)
            SetValue(c_Ac_Title_ID, value)
            NewDirtyCol(c_Ac_Title_ID)
        End Set
    End Property
    Public Property f_Ac_IO() As Short
        Get
            Return GetValue(c_Ac_IO)
        End Get
        Set(value As Short)
            SetValue(c_Ac_IO, value)
            NewDirtyCol(c_Ac_IO)
        End Set
    End Property
    Public Property f_S_Date() As Date
        Get
            Return GetValue(c_S_Date)
        End Get
        Set(value As Date)
            SetValue(c_S_Date, value)
            NewDirtyCol(c_S_Date)
        End Set
    End Property
    Public Property f_Pallet_ID() As String
        Get
            Return GetValue(c_Pallet_ID)
        End Get
        Set(value As String)
            SetValue(c_Pallet_ID, value)
            NewDirtyCol(c_Pallet_ID)
        End Set
    End Property
    Public Property f_Delivery_Qty() As Decimal
        Get
            Return GetValue(c_Delivery_Qty)
        End Get
        Set(value As Decimal)
            SetValue(c_Delivery_Qty, value)
            NewDirtyCol(c_Delivery_Qty)
        End Set
    End Property
    Public Property f_Left_Qty() As Decimal
        Get
            Return GetValue(c_Left_Qty)
        End Get
        Set(value As Decimal)
            SetValue(c_Left_Qty, value)
            NewDirtyCol(c_Left_Qty)
        End Set
    End Property
    ''' <summary>
    ''' S_Invoice is the status byte that Update_Real_Invoiced_Status sets to 0, 1, 2 or 3, and that
    ''' Force_Delete_OF_Ac_Sale branches on.
    ''' </summary>
    Public Property f_S_Qty_Invoice() As Byte
        Get
            Return GetValue(c_S_Qty_Invoice)
        End Get
        Set(value As Byte)
            SetValue(c_S_Qty_Invoice, value)
            NewDirtyCol(c_S_Qty_Invoice)
        End Set
    End Property
    Public Property f_S_Invoice() As Byte
        Get
            Return GetValue(c_S_Invoice)
        End Get
        Set(value As Byte)
            SetValue(c_S_Invoice, value)
            NewDirtyCol(c_S_Invoice)
        End Set
    End Property
    Public Property f_S_Real_Invoiced_Qty() As Integer
        Get
            Return GetValue(c_S_Real_Invoiced_Qty)
        End Get
        Set(value As Integer)
            SetValue(c_S_Real_Invoiced_Qty, value)
            NewDirtyCol(c_S_Real_Invoiced_Qty)
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Runs in one Op. When both Ac_Book_ID and Ac_ID are positive, it first updates that book's
    ''' ledger row keyed by this Ac_ID, passing SV_ID with a Nothing value. It then deletes this
    ''' sale row. A book or ledger ID of zero skips the ledger step entirely.
    ''' </summary>
    Public Function op_Sale_Delete() As Op
        Dim xOp As Op = Nothing
        Try
            xOp = New Op(706010, "删除销售项", True, True, "")
            If f_Ac_Book_ID > 0 And f_Ac_ID > 0 Then
                ' Rows(0) throws if bu_ac has no row for the book; the Catch then rolls back the
                ' Op before anything is committed.
                Dim Ac_Table As String = DataControl.DC.GetTable("select ac_table from bu_ac where ac_book_id=" & f_Ac_Book_ID, True).Rows(0).Item("ac_table")
                xOp.Update(Ac_Table, c_SV_ID, {Nothing}, c_Ac_ID, f_Ac_ID, "")
            End If
            Delete(xOp)
            xOp.Commit()
        Catch ex As Exception
            ' On failure the result is Nothing, the shared connection is closed and the message
            ' with its stack trace is shown; callers detect failure by checking for Nothing.
            If Not xOp Is Nothing Then xOp.RollBack()
            xOp = Nothing
            DataControl.DC.CloseConnection()
            MsgBox(ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
        End Try
        Return xOp
    End Function
    ''' <summary>
    ''' Returns the current company's sales carrying the listed account titles whose Ac_ID is
    ''' missing from their book's ledger table. It builds one sub-query per distinct book and joins
    ''' them with Union All. The result is Nothing, not an empty table, when the company has no
    ''' sales linked to any book.
    ''' </summary>
    Public Shared Function Get_Company_Sale_WithoutAc_Err() As DataTable
        ' 找到所有的不在账中的本公司的销售项
        Dim SQL1 As String = "select distinct Bu_Ac.Ac_Book_ID, Bu_Ac.Ac_Table From Sale_Value inner join Bu_Ac On Sale_Value.Ac_Book_ID = Bu_Ac.Ac_Book_ID Where Sale_Value.Company_ID=" & ERP_RALDATEC.RALDATEC.ID
        Dim tAcBook As DataTable = DataControl.DC.GetTable(SQL1, True)
        If tAcBook.Rows.Count = 0 Then Return Nothing

        SQL1 = ""

        For i As Integer = 0 To tAcBook.Rows.Count - 1
            Dim Ac_Table As String = tAcBook.Rows(i).Item("Ac_Table")
            Dim Ac_Book_ID As Integer = tAcBook.Rows(i).Item(c_Ac_Book_ID)
            ' Doubling any "]" inside Ac_Table keeps the name valid inside the square-bracket
            ' identifier. The Chinese aliases become the result's column headers.
            Dim p As String = "Select Sale_Value.SV_ID, CF_ID, CF_Name As 客户工厂,PS_ID, dbo.Get_PS_Info(PS_ID) As 产品, S_Date As 日期, S_Qty As 数量,dbo.SV_Get_Invoiced(Sale_Value.SV_ID) as 开票 From Sale_Value " &
                " Where (Ac_Title_ID=2302 Or Ac_Title_ID=2303 Or Ac_Title_ID=2306 Or Ac_Title_ID=2307 Or Ac_Title_ID=2350) And Ac_Book_ID=" & Ac_Book_ID & " And Ac_ID Not In (Select Ac_ID From [" & Replace(Ac_Table, "]", "]]") & "])"
            ' Every piece has the same select list, so each later piece can be appended with Union
            ' All.
            If i = 0 Then
                SQL1 = p
            Else
                SQL1 = SQL1 & vbCrLf & " Union All " & vbCrLf & p
            End If
        Next
        Return DataControl.DC.GetTable(SQL1, True)
    End Function
    ''' <summary>
    ''' S_Invoice is a Byte, so the three branches cover every value. A status of 0 with Checked set
    ''' is refused. A status of 0 without Checked takes the plain delete. Any invoiced status takes
    ''' the reallocation delete. The Op returned by either delete is discarded here.
    ''' </summary>
    Public Sub Force_Delete_OF_Ac_Sale()
        If f_S_Invoice = 0 And f_Checked = True Then
            MsgBox("此销售未开票，但是已经对账；必须先撤销对账，然后才可以删除。")
            Return
        End If
        If f_S_Invoice = 0 And f_Checked = False Then
            op_Sale_Delete()
            Return
        End If

        If f_S_Invoice > 0 Then
            op_Sale_Invoiced_Delete()
            Return
        End If
    End Sub
    ''' <summary>
    ''' Before deleting this invoiced sale, reassigns each of its SV_CII quantities to other sales
    ''' with the same Bu_ID, PS_ID and CF_ID. Those sales must also have S_Invoice below 2, an
    ''' S_Price within 0.0001 of this one, and open quantity left. The earliest S_Date is filled
    ''' first. Returns the committed Op, or Nothing when there is no room or a step fails.
    ''' </summary>
    Public Function op_Sale_Invoiced_Delete() As Object
        ' Ved is the total quantity currently allocated to this sale across its SV_CII rows, which
        ' is what must be placed elsewhere.
        Dim Ved As Decimal = DataControl.DC.GetRow("Select Convert(decimal(19,4),Sum(Qty)) As Ved From SV_CII Where SV_ID=" & f_SV_ID, Nothing)("Ved")

        Dim SQL1 As String
        SQL1 = ""
        ' Per candidate, ed is its already-allocated SV_CII quantity; Noted and AvailQty both
        ' start as S_Qty minus ed, and FillQty starts at 0. AvailQty and FillQty are working
        ' columns changed in memory by the loop below.
        SQL1 += " Select Sale_Value.sv_ID, S_Qty, ed , S_Qty- ISNULL(ed,0) as Noted, " & vbCrLf
        SQL1 += " S_Qty-ISNULL(ed,0) as AvailQty, Convert(decimal(19,4),0) As FillQty "
        SQL1 += " From Sale_Value "
        SQL1 += " Left Join " & vbCrLf
        SQL1 += " (select Sale_Value.sv_ID, SUM(qty) As ed from Sale_Value " & vbCrLf
        SQL1 += " inner join sv_cii on sale_value.sv_ID= sv_cii.sv_Id "

        SQL1 += " Where Bu_ID=" & f_Bu_ID & " And PS_ID=" & f_PS_ID & " And CF_ID=" & f_CF_ID & " And S_Invoice <2 "
        SQL1 += " And Abs(Sale_Value.S_Price - " & f_S_Price & ")<0.0001 "
        SQL1 += " Group by Sale_Value.SV_ID) as Ved on sale_value.SV_ID=Ved.SV_ID " & vbCrLf
        SQL1 += " where Bu_ID=" & f_Bu_ID & " and ps_ID=" & f_PS_ID & " and CF_ID=" & f_CF_ID & " And S_Invoice <2 " & vbCrLf
        SQL1 += " And Abs(Sale_Value.S_Price - " & f_S_Price & ")<0.0001 "
        ' Only other sales with open quantity left are candidates, so every row of t starts with
        ' AvailQty above zero.
        SQL1 += " And S_Qty - Isnull(ed,0) > 0 And Sale_Value.SV_ID<>" & f_SV_ID & " "
        SQL1 += " Order by S_Date" & vbCrLf
        SQL1 += "" & vbCrLf
        Dim t As DataTable = DataControl.DC.GetTable(SQL1, True)

        If t.Rows.Count = 0 Then
            MsgBox("找不到未开票的销售记录，来补充发票对应的销售项。")
            Return Nothing
        End If
        ' Aborts before any write if the candidates' combined open quantity is below Ved. For
        ' example, Ved 10 against Noted values 4 and 3 gives 7 < 10, so nothing changes.
        If CDec(DC.Isnull(t.Compute("Sum(Noted)", ""), 0)) < Ved Then
            MsgBox("未能找到足够的未开票的销售记录，来补充发票对应的销售项。")
            Return Nothing
        End If

        ' The copy is a snapshot of the original allocation rows taken before the loop reassigns
        ' SV_ID, Qty and Money through the wrappers; the delete pass below works from it.
        Dim tSV_CII As DataTable = DataControl.DC.GetTable("Select * From SV_CII Where SV_ID=" & f_SV_ID, True)
        Dim tSV_CII_Bak As DataTable = tSV_CII.Copy
        Dim xOp As Op = Nothing
        Try
            xOp = New Op(706011, "删除已开票销售项", True, True, "")
            ' Greedy fill, worked example: for an allocation of 10 with candidates whose AvailQty
            ' are 4 and then 8, the first gets a new SV_CII row of 4 (leftQty 6). The second gets
            ' 6 and is left with AvailQty 2. Because t is updated in place, the next allocation
            ' row continues from that remaining 2.
            For i As Integer = 0 To tSV_CII.Rows.Count - 1
                Dim tr As t_SV_CII = New t_SV_CII(tSV_CII.Rows(i))
                Dim isEnd As Boolean = False
                Dim leftQty As Decimal = tr.f_Qty
                For j As Integer = 0 To t.Rows.Count - 1
                    Dim row As DataRow = t.Rows(j)
                    Dim tSV_ID As Long = row(c_SV_ID)
                    Dim tNoted As Decimal = row("Noted")
                    Dim tAvailQty As Decimal = row("AvailQty")
                    Dim tFilledQty As Decimal = row("FillQty")
                    ' Candidates drained by earlier allocation rows are skipped.
                    If tAvailQty > 0 Then
                        If tAvailQty >= leftQty Then
                            tr.f_SV_ID = tSV_ID
                            tr.f_Qty = leftQty
                            ' Money for the new row is priced at this sale's S_Price, not at the
                            ' candidate's own price; the two differ by less than 0.0001.
                            tr.f_Money = leftQty * f_S_Price
                            tr.Insert(xOp)
                            row("AvailQty") -= leftQty
                            row("FillQty") += leftQty
                            leftQty = 0
                            isEnd = True
                        Else
                            tr.f_SV_ID = tSV_ID
                            tr.f_Qty = tAvailQty
                            tr.f_Money = tAvailQty * f_S_Price
                            tr.Insert(xOp)
                            row("AvailQty") -= tAvailQty
                            row("FillQty") += tAvailQty
                            leftQty -= tAvailQty
                        End If
                    End If
                    If isEnd = True Then Exit For
                Next
            Next
            ' Deletes every original allocation row in the same Op and refreshes invoice status
            ' for the SV_ID recorded on each of them.
            For i As Integer = 0 To tSV_CII_Bak.Rows.Count - 1
                Dim tr As t_SV_CII = New t_SV_CII(tSV_CII_Bak.Rows(i))
                tr.Delete(xOp)
                t_Cu_Invoice.sub_Update_SV_Invoice_Status(xOp, tr.f_SV_ID)
            Next
            ' Refreshes status for every candidate in t, including those that received no
            ' quantity.
            For i As Integer = 0 To t.Rows.Count - 1
                Dim tSV_ID As Long = t.Rows(i)(c_SV_ID)
                t_Cu_Invoice.sub_Update_SV_Invoice_Status(xOp, tSV_ID)
            Next
            ' The sale itself is deleted last, so any earlier failure rolls back all inserts and
            ' deletes together; unlike op_Sale_Delete, no message is shown on failure.
            Delete(xOp)
            xOp.Commit()
        Catch ex As Exception
            If Not xOp Is Nothing Then xOp.RollBack()
            xOp = Nothing
        End Try
        Return xOp
    End Function

    ''' <summary>
    ''' Covers the case op_Sale_Invoiced_Delete refuses: it proceeds only when open quantity cannot
    ''' absorb Ved. It then moves all of this sale's SV_CII rows onto the most recent other sale
    ''' with the same Bu_ID, PS_ID and CF_ID and a title of 2302, 2303 or 2306.
    ''' </summary>
    Public Function Force_Delete_OF_Ac_Sale_More() As Op
        Dim Ved As Decimal = DataControl.DC.GetRow("Select Convert(decimal(19,4),Sum(Qty)) As Ved From SV_CII Where SV_ID=" & f_SV_ID, Nothing)("Ved")

        Dim SQL1 As String
        SQL1 = ""
        SQL1 += " Select Sale_Value.sv_ID, S_Qty, ed , S_Qty- ISNULL(ed,0) as Noted, " & vbCrLf
        SQL1 += " S_Qty-ISNULL(ed,0) as AvailQty, Convert(decimal(19,4),0) As FillQty "
        SQL1 += " From Sale_Value "
        SQL1 += " Left Join " & vbCrLf
        SQL1 += " (select Sale_Value.sv_ID, SUM(qty) As ed from Sale_Value " & vbCrLf
        SQL1 += " inner join sv_cii on sale_value.sv_ID= sv_cii.sv_Id "

        SQL1 += " Where Bu_ID=" & f_Bu_ID & " And PS_ID=" & f_PS_ID & " And CF_ID=" & f_CF_ID & " And S_Invoice <2 "
        SQL1 += " And Abs(Sale_Value.S_Price - " & f_S_Price & ")<0.0001 "
        SQL1 += " Group by Sale_Value.SV_ID) as Ved on sale_value.SV_ID=Ved.SV_ID " & vbCrLf
        SQL1 += " where Bu_ID=" & f_Bu_ID & " and ps_ID=" & f_PS_ID & " and CF_ID=" & f_CF_ID & " And S_Invoice <2 " & vbCrLf
        SQL1 += " And Abs(Sale_Value.S_Price - " & f_S_Price & ")<0.0001 "
        ' Unlike op_Sale_Invoiced_Delete, this query does not exclude the current SV_ID.
        SQL1 += " And S_Qty - Isnull(ed,0) > 0 "
        SQL1 += " Order by S_Date" & vbCrLf
        SQL1 += "" & vbCrLf
        Dim t As DataTable = DataControl.DC.GetTable(SQL1, True)

        Dim isError As Boolean = False
        If t.Rows.Count = 0 Then
            isError = True
        End If
        ' With no candidates, Compute yields a null that Isnull turns into 0, so any positive Ved
        ' marks the error case. For example, Ved 10 against total Noted 6 sets isError, and the
        ' method continues.
        If CDec(DC.Isnull(t.Compute("Sum(Noted)", ""), 0)) < Ved Then
            isError = True
        End If

        ' isError False means enough open quantity exists, so this method stops and leaves the
        ' work to the other delete path.
        If isError = False Then '没有过量开票
            MsgBox("没有过量开票，试试其它方法。")
            Return Nothing
        End If

        Dim tSV_CII As DataTable = DataControl.DC.GetTable("Select * From SV_CII Where SV_ID=" & f_SV_ID, True)

        SQL1 = ""
        ' The target needs no price, S_Invoice or open-quantity match; Order by S_Date Desc with
        ' Top 1 picks the latest qualifying sale.
        SQL1 += " Select Top 1 Sale_Value.sv_ID " & vbCrLf
        SQL1 += " From Sale_Value "
        SQL1 += " Where Bu_ID = " & f_Bu_ID & " and PS_ID=" & f_PS_ID & " and CF_ID=" & f_CF_ID & vbCrLf
        SQL1 += " And Ac_Title_ID In (2302,2303,2306) "
        SQL1 += " And SV_ID<>" & f_SV_ID
        SQL1 += " Order by S_Date Desc " & vbCrLf
        SQL1 += "" & vbCrLf
        Dim tSV As DataTable = DataControl.DC.GetTable(SQL1, True)
        If tSV.Rows.Count = 0 Then
            MsgBox("没有可以转移的其它销售项.")
            Return Nothing
        End If

        Dim sv_id_go As Long = tSV.Rows(0).Item(c_SV_ID)
        Dim xOp As Op = Nothing
        Try
            xOp = New Op(706011, "删除已开票销售项", True, True, "")
            For i As Integer = 0 To tSV_CII.Rows.Count - 1
                Dim tr As t_SV_CII = New t_SV_CII(tSV_CII.Rows(i))
                Dim tr_go As t_SV_CII = New t_SV_CII()
                ' When the target already has a row for the same CII_ID, quantities are merged
                ' into it instead of adding a second row. For example, a target Qty 3 / Money 30
                ' plus a moved Qty 2 / Money 20 becomes Qty 5 / Money 50, and the moved row is
                ' deleted.
                Dim Exist As Boolean = tr_go.ExistAndFill(xOp, "CII_ID=" & tr.f_CII_ID & " And SV_ID=" & sv_id_go)
                If Exist = False Then
                    tr.f_SV_ID = sv_id_go
                    tr.Update_DirtyCols(xOp)
                Else
                    tr_go.f_Qty += tr.f_Qty
                    tr_go.f_Money += tr.f_Money
                    tr_go.Update_DirtyCols(xOp)
                    tr.Delete(xOp)
                End If
            Next

            ' Only the target's invoice status is refreshed before this sale is deleted within the
            ' same Op.
            t_Cu_Invoice.sub_Update_SV_Invoice_Status(xOp, sv_id_go)
            Delete(xOp)
            xOp.Commit()
        Catch ex As Exception
            If Not xOp Is Nothing Then xOp.RollBack()
            xOp = Nothing
        End Try
        Return xOp
    End Function


    ''' <summary>
    ''' Sets S_Real_Invoiced_Qty in memory from the sum of this sale's SV_CII quantities. The query
    ''' runs through the given Op when one is passed, otherwise directly through DC. No rows gives
    ''' 0. The new value is not written back here.
    ''' </summary>
    Public Sub Update_Real_Invoiced(ByVal mop As Op)
        Dim SQL1 As String = "Select SV_ID, Isnull(sum(Qty),0) As Invoiced_Qty from SV_Cii Where SV_ID=" & f_SV_ID & " Group By SV_ID "
        Dim row As DataRow
        If mop Is Nothing Then
            row = DataControl.DC.GetRow(SQL1, Nothing)
        Else
            row = mop.GetRow(SQL1)
        End If
        If row Is Nothing Then
            f_S_Real_Invoiced_Qty = 0
            Return
        End If
        f_S_Real_Invoiced_Qty = row("Invoiced_Qty")
    End Sub
    ''' <summary>
    ''' The inner join means sales with no SV_CII rows keep whatever S_Real_Invoiced_Qty they
    ''' already had; they are not reset to 0.
    ''' </summary>
    Public Shared Sub Update_Real_Invoiced_All()
        Dim SQL1 As String
        SQL1 = " Update Sale_Value Set Sale_Value.S_Real_Invoiced_Qty=Sx.Invoiced_Qty "
        SQL1 += " From Sale_Value "
        SQL1 += " Inner Join "
        SQL1 += " (select SV_ID, sum(Qty) As Invoiced_Qty from SV_Cii Group By SV_ID) As Sx On Sx.SV_ID=Sale_Value.Sv_ID "

        '《修改已开数但实际上有更多的实开数的问题》
        DataControl.DC.ExecuteNonQuery(SQL1)

    End Sub
    '《修改已开数但实际上有更多的实开数的问题》
    Public Shared Sub Update_Real_Invoiced(ByVal cF_ID As Integer, ByVal pS_ID As Integer)
        ' Same bulk update as Update_Real_Invoiced_All, limited to one CF_ID and PS_ID pair, with
        ' the same rule that unmatched sales are left untouched.
        Dim SQL1 As String
        SQL1 = " Update Sale_Value Set Sale_Value.S_Real_Invoiced_Qty=Sx.Invoiced_Qty "
        SQL1 += " From Sale_Value "
        SQL1 += " Inner Join "
        SQL1 += " (select SV_ID, sum(Qty) As Invoiced_Qty from SV_Cii Group By SV_ID) As Sx On Sx.SV_ID=Sale_Value.Sv_ID "
        SQL1 += " Where Sale_Value.CF_ID=" & cF_ID & " And Sale_Value.PS_ID=" & pS_ID

        DataControl.DC.ExecuteNonQuery(SQL1)

    End Sub
    ''' <summary>
    ''' Counts only SV_CII rows whose CII row links to an existing Cu_Invoice, so allocations
    ''' without an invoice header are ignored. It then sets the status and saves the changed columns
    ''' outside any Op.
    ''' </summary>
    Public Sub Update_Real_Invoiced_Status()
        Dim SQL1 As String
        SQL1 = "Select SV_Cii.SV_ID, Isnull(sum(SV_Cii.Qty),0) As Invoiced_Qty from SV_Cii 
        Inner Join Cii On SV_CII.CII_ID=Cii.CII_ID 
        Inner Join Cu_Invoice On Cu_Invoice.Ci_ID=Cii.Ci_ID 
        Where SV_Cii.SV_ID=" & f_SV_ID & " Group By SV_Cii.SV_ID "

        Dim row As DataRow = DataControl.DC.GetRow(SQL1, Nothing)

        ' With no linked invoices, both the real quantity and the status go back to 0.
        If row Is Nothing Then
            f_S_Real_Invoiced_Qty = 0
            f_S_Invoice = 0
        Else '《修改已开数但实际上有更多的实开数的问题》

            f_S_Real_Invoiced_Qty = row("Invoiced_Qty")
            ' Against S_Qty 10: invoiced 7 gives 1, invoiced 10 gives 2, and invoiced 12 gives 3;
            ' only one of the three comparisons can hold.
            If f_S_Real_Invoiced_Qty < f_S_Qty Then f_S_Invoice = 1
            If f_S_Real_Invoiced_Qty = f_S_Qty Then f_S_Invoice = 2
            If f_S_Real_Invoiced_Qty > f_S_Qty Then f_S_Invoice = 3
        End If

        Update_DirtyCols()

    End Sub
    ''' <summary>
    ''' Builds a predicate that excludes five title IDs, qualified by the given table name. With the
    ''' default it returns " Not Sale_Value.Ac_Title_ID In (2399,2349,2305,2351,2307)", ready to
    ''' append after And.
    ''' </summary>
    Public Shared Function SQL_No_NotNormal_Title(Optional ByVal Table As String = "Sale_Value") As String
        Return " Not " & Table & ".Ac_Title_ID In (" & 2399 & "," & 2349 & "," & 2305 & "," & 2351 & "," & 2307 & ")"
    End Function


End Class
