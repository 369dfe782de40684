Imports DataControl
Partial Public Class Ac_Book


    ''' <summary>
    ''' Builds the column list for an outside-warehouse query. When Bu.IO is -1, it returns the
    ''' account columns plus the lot, operator and delivery columns. For any other value it falls
    ''' back to Ac_Part_Field. The list expects the joins from Ac_Pro_SO_From_Table, and it ends
    ''' without a trailing comma so a FROM clause can follow directly.
    ''' </summary>
    Public Function Ac_Pro_SO_Field_With_AccountTable() As String
        If Bu.IO = -1 Then
            ' Three constant columns (book name, book ID and account table name) are added to
            ' every row, so each row records which book it came from. Name and Ac_Table pass
            ' through DC.Str_Y first, while ID is concatenated as is.
            Ac_Pro_SO_Field_With_AccountTable = DC.Str_Y(Name) & " As 帐本, " & ID & " As Ac_Book_ID, " & DC.Str_Y(Ac_Table) & " As Ac_Table, "
            ' Ac_IO is split into two quantity columns. For example, Ac_IO=-1 with Ac_Quantity=20
            ' gives 入库 NULL and 出库 20, and Ac_IO=1 gives the reverse. Any Ac_IO other than -1,
            ' including NULL, is labelled 入库 in the [出/入库] column.
            Ac_Pro_SO_Field_With_AccountTable &= " Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Program.Pm_Code As 项目代码,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," & mAc_Table & ".LotID,AcLotNo As 批次, " & Bu.Lot_Table & ".LotDate As 批次入库日期," & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方, " & mAc_Table & ".Sub_Entity_Name As 生产基地,LotStatus.LotStatus As 状态,Ac_RecordNo As 单据号,Ac_Remark As 备注," & mAc_Table & ".SID, "
            Ac_Pro_SO_Field_With_AccountTable &= "HR.HR_Name As 操作者, "
            ' A missing tracking number becomes an empty string, so the column never holds NULL.
            Ac_Pro_SO_Field_With_AccountTable &= " (Case When Account_Delivery.TrackNo is null Then '' Else Account_Delivery.TrackNo End) As [物流号],  "
            Ac_Pro_SO_Field_With_AccountTable &= " Account_Delivery.Delivery_Date  As [发出日期],  "
            Ac_Pro_SO_Field_With_AccountTable &= " " & mAc_Table & ".op_date,Item.KisCode "

        Else
            Return Ac_Part_Field()
        End If

    End Function

    ''' <summary>
    ''' Uses one signed-neutral quantity column instead of the in/out split, and appends a constant
    ''' bit column 选择 equal to 1 on every row. DB_Get_SO_Warehouse_Not_Imported_Sale pairs it with
    ''' Ac_Pro_SO_From_Table.
    ''' </summary>
    Public Function Ac_Pro_SO_Field2() As String
        Ac_Pro_SO_Field2 = "Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO, " & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID," & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,  Program.Pm_Code As 项目代码,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,Ac_Quantity As 数量,Ac_Unit As 单位," & mAc_Table & ".LotID, AcLotNo As 批次, Ac_RecordNo As 单据号,Ac_Remark As 备注," & mAc_Table & ".SID, Convert(bit,1) As 选择 "
    End Function

    ''' <summary>
    ''' Inner joins drop any account row whose Item, Item_Version, Product, PS_Version, LotStatus,
    ''' Ac_Title or Program row is missing. HR is reached from the account sheet through its Doer
    ''' column matched to HR_ID. Account_Delivery and CF_Base are added with LeftJoin, so delivery
    ''' and site columns may be NULL.
    ''' </summary>
    Public Function Ac_Pro_SO_From_Table() As String
        Return " From " & Ac_Table & " Inner Join Item On Item.Item_ID=" & Ac_Table & ".Item_ID  " & "Inner Join Item_Version On Item_Version.IV_ID=" & Ac_Table & ".IV_ID  " & "Inner Join Product On Product.Product_ID=" & Ac_Table & ".Product_ID  " & "Inner Join PS_Version On PS_Version.PS_ID=" & Ac_Table & ".PS_ID  " & "Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " & Join(Ac_Table, Bu.Lot_Table, "LotID") & " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID  Inner Join Program On Product.Program_ID=Program.Program_ID " & Join(Ac_Table, Bu.Account_Sheet_Table, "SID") & LeftJoin(Bu.Account_Sheet_Table, "HR", "Doer", "HR_ID") & LeftJoin(Ac_Table, "Account_Delivery", "Delivery_ID") & " " & LeftJoin(Bu.Account_Sheet_Table, "CF_Base", "Sub_Entity_ID", "CFB_ID") & " "

    End Function

    ''' <summary>
    ''' Variant of the outside-warehouse column list for nonconforming lots. It adds the lot's
    ''' LotDescription as 不合格批次说明 and omits the book, operator and delivery columns. It matches the
    ''' joins in AcNG_Pro_SO_From_Table.
    ''' </summary>
    Public Function AcNG_Pro_SO_Field() As String
        AcNG_Pro_SO_Field = "Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID, Program.Pm_Code As 项目代码,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," & mAc_Table & ".LotID,AcLotNo As 批次, " & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态, " & Bu.Lot_Table & ".LotDescription As 不合格批次说明, Ac_RecordNo As 单据号,Ac_Remark As 备注," & mAc_Table & ".SID, "
        AcNG_Pro_SO_Field &= " " & mAc_Table & ".op_date,Item.KisCode "

    End Function
    ''' <summary>
    ''' Differs from Ac_Pro_SO_From_Table in three ways: HR is matched through the account sheet's
    ''' Warehouse column instead of Doer, CF_Base is not joined, and the lot table join comes after
    ''' the account sheet join.
    ''' </summary>
    Public Function AcNG_Pro_SO_From_Table() As String
        Return " From " & Ac_Table & " Inner Join Item On Item.Item_ID=" & Ac_Table & ".Item_ID  " & "Inner Join Item_Version On Item_Version.IV_ID=" & Ac_Table & ".IV_ID  " & "Inner Join Product On Product.Product_ID=" & Ac_Table & ".Product_ID  " & "Inner Join PS_Version On PS_Version.PS_ID=" & Ac_Table & ".PS_ID  " & "Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID  " & "Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID  Inner Join Program On Product.Program_ID=Program.Program_ID " & Join(Ac_Table, Bu.Account_Sheet_Table, "SID") & Join(Ac_Table, Bu.Lot_Table, "LotID") & LeftJoin(Ac_Table, "Account_Delivery", "Delivery_ID") & " " & LeftJoin(Bu.Account_Sheet_Table, "HR", "Warehouse", "HR_ID")

    End Function
    ''' <summary>
    ''' Column list for the consigned-at-customer book. It has no lot status, lot date, operator or
    ''' delivery columns because Ac_Pro_Sale_From_Table joins none of those tables. As in the other
    ''' builders, a Bu.IO other than -1 falls back to Ac_Part_Field.
    ''' </summary>
    Public Function Ac_Pro_Sale_Field() As String
        If Bu.IO = -1 Then
            Ac_Pro_Sale_Field = "Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID, Program.Pm_Code As 项目代码,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," & mAc_Table & ".LotID,AcLotNo As 批次, " & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,Ac_Remark As 备注," & mAc_Table & ".SID, "
            Ac_Pro_Sale_Field &= " " & mAc_Table & ".op_date,Item.KisCode "

        Else
            Return Ac_Part_Field()
        End If

    End Function
    ''' <summary>
    ''' Joins only the item, product, version, title and program tables. This is why
    ''' Ac_Pro_Sale_Field reads lot number, entity name and record number straight from the account
    ''' table.
    ''' </summary>
    Public Function Ac_Pro_Sale_From_Table() As String
        Return " From " & Ac_Table & " Inner Join Item On Item.Item_ID=" & Ac_Table & ".Item_ID  " & "Inner Join Item_Version On Item_Version.IV_ID=" & Ac_Table & ".IV_ID  " & "Inner Join Product On Product.Product_ID=" & Ac_Table & ".Product_ID  " & "Inner Join PS_Version On PS_Version.PS_ID=" & Ac_Table & ".PS_ID  " & "Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID  Inner Join Program On Product.Program_ID=Program.Program_ID "
    End Function
    ''' <summary>
    ''' Transit columns reverse the wording: Ac_IO=-1 reads 到货 and anything else reads 交运. Title and
    ''' lot number come from the scalar functions dbo.Get_Title and dbo.Get_LotNO instead of joins.
    ''' Delivery codes map to labels, with NULL giving an empty string: Abroad 0 is 内销 and other
    ''' values are 出口; Mass 1 is 批量 and others are 样品; DT_ID 1 is 海运, 3 is 空运, and any other value
    ''' such as 2 is 其它. Account_Sheet.Audit=1 shows 已锁.
    ''' </summary>
    Public Function Ac_Transit_Field() As String
        Ac_Transit_Field = "Ac_ID,Ac_Date As 日期,Ac_IO,(Case When Ac_IO=-1 Then '到货' Else '交运' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,dbo.Get_Title(" & mAc_Table & ".Ac_Title_ID) As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Product.Product_PartNo As 客户零件号, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,(Case when Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Unit As 单位,LotID,dbo.Get_LotNO(LOTID) As 批次, Ac_Entity,CF_Chinese_Name As 客户,Ac_Remark As 备注," & " (Case When Account_Delivery.Dc_No is null Then '' Else Account_Delivery.Dc_No End) As [物流号],  " & " (Case When Account_Delivery.Abroad is null Then '' When Account_Delivery.Abroad=0 Then '内销' Else '出口' End) As [内销/外销],  " & " (Case When Account_Delivery.Mass is null Then '' When Account_Delivery.Mass=1 Then '批量' Else '样品' End) As [批量/样品]," & " (Case When Account_Delivery.DT_ID is null Then '' When Account_Delivery.DT_ID=1 Then '海运' When Account_Delivery.DT_ID=3 Then '空运' Else '其它' End) As [运输方式], " & " Account_Delivery.Contract_No As [海运/空运合同号]," & " Account_Delivery.Delivery_ID, " & " (Case When Account_Sheet.Audit=1 Then '已锁' Else '' End) As 审核锁定 "
    End Function

    ''' <summary>
    ''' Passes the searchable columns, qualified with the table name AT, to
    ''' DC.SQL_MakeUp_Multi_Filter together with Item.Item_ID. The returned condition therefore only
    ''' works in a query that joins Item and names the account table as AT.
    ''' </summary>
    Public Shared Function Ac_Filter(ByVal Filter As String, AT As String) As String
        Ac_Filter = DC.SQL_MakeUp_Multi_Filter(AT & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & AT & ".Ac_Entity_Name," & AT & ".AcLotNo,dbo.Get_Title(" & AT & ".Ac_Title_ID)", "Item.Item_ID", Filter)
    End Function
    Public Shared Function Ac_Pro_Filter2(ByVal Filter As String, Optional AT As String = "") As String


        ' With no AT the column names stay unqualified, so they resolve only if no other joined
        ' table shares them. This form also passes Ac_Date and PS_ID for the helper's extra
        ' arguments.
        If AT = "" Then
            Ac_Pro_Filter2 = DC.SQL_MakeUp_Multi_Filter("Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2,Ac_Entity_Name,AcLotNo,dbo.Get_Title(Ac_Title_ID),Product.Abb,Product.Product_PartNo", "Item.Item_ID,PS_ID", "Ac_Date", Filter)

        Else
            ' AcLotNo stays unqualified even in this branch, so it must be unique among the joined
            ' tables.
            Ac_Pro_Filter2 = DC.SQL_MakeUp_Multi_Filter(AT & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & AT & ".Ac_Entity_Name,AcLotNo,dbo.Get_Title(" & AT & ".Ac_Title_ID),Product.Abb,Product.Product_PartNo", "Item.Item_ID," & AT & ".PS_ID", AT & ".Ac_Date", Filter)

        End If
    End Function
    ''' <summary>
    ''' Returns today's entries, newest Ac_ID first. The date literal comes from VB's Date-to-String
    ''' conversion of Today, so its text follows the current culture. Book types with no case,
    ''' including 在途货物帐, fall through and the function returns Nothing.
    ''' </summary>
    Public Function DB_Get_Today() As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                ' Wujin switches the parts books to a separate pair of column and FROM builders.
                If Wujin = False Then
                    Return GetTable("Select " & Ac_Part_Field() & Ac_Part_From_Table() & " Where " & "Ac_Date='" & Today & "' " & " Order By Ac_ID desc", True)
                Else
                    Return GetTable("Select " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & " Where Ac_Date='" & Today & "'  Order By Ac_ID desc", True)
                End If

            Case Ac_Book_Type.成品帐, Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐

                Return GetTable("Select " & Ac_Pro_Field() & Ac_Pro_From_Table() & " Where Ac_Date='" & Today & "' Order By Ac_ID desc", True)

            Case Ac_Book_Type.在途货物帐

        End Select

    End Function

    ''' <summary>
    ''' Returns the 50 newest entries by Ac_ID, with the column and join set chosen by book type.
    ''' The parts and finished-goods books keep only normal-status (正常使用) rows. Book types without a
    ''' case return Nothing.
    ''' </summary>
    Public Function DB_Get_Recent_50_With_SA() As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.线边仓账
                If Wujin = False Then
                    Return GetTable("Select Top 50 " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() & " Where Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID desc", True)
                Else
                    Return GetTable("Select Top 50 " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & " Order By Ac_ID desc", True)
                End If
            Case Ac_Book_Type.在途货物帐
                ' The FROM clause is built inline because transit rows need Customer_Facility,
                ' matched on Ac_Entity=CF_ID, for the 客户 name. Account_Sheet is joined through
                ' Account_Delivery.SID, so the audit lock reflects the delivery's sheet. "From "
                ' has no leading space here and depends on Ac_Transit_Field ending with one.
                Return GetTable("Select Top 50 " & Ac_Transit_Field() & "From " & Ac_Table & "  Inner Join Item On Item.Item_ID=" & Ac_Table & ".Item_ID " & Join(Ac_Table, "Product", "Product_ID") & Join(Ac_Table, "PS_Version", "PS_ID") & Join(Ac_Table, "Customer_Facility", "Ac_Entity", "CF_ID") & Join(Ac_Table, "Account_Delivery", "Delivery_ID") & Join("Account_Delivery", "Account_Sheet", "SID") & " Order By Ac_ID desc", True)
            Case Ac_Book_Type.成品帐
                ' Ac_ID is qualified with Ac_Table in the ORDER BY, unlike the other cases.
                Dim RR = GetTable("Select Top 50 " & Ac_Pro_Field_With_SA() & Ac_Pro_From_Table_With_SA() & " Where Status_ID=" & LotStatus.正常使用 & " Order By " & Ac_Table & ".Ac_ID desc", True)
                ' The fetched table goes through Deal_Pro_Ac_Two_Storage_Area before it is
                ' returned, so callers receive it after that step.
                Deal_Pro_Ac_Two_Storage_Area(RR)
                Return RR
            Case Ac_Book_Type.在外仓库帐
                ' The outside warehouse treats both normal and stocked-for-finished-goods (成品备货)
                ' lots as good. DB_Get_Recent_50_NG selects every other status.
                Return GetTable("Select Top 50 " & Ac_Pro_SO_Field() & Ac_Pro_SO_From_Table() & " Where (Status_ID=" & LotStatus.正常使用 & " Or Status_ID=" & LotStatus.成品备货 & ") Order By Ac_ID desc", True)
            Case Ac_Book_Type.成品寄存客户帐
                Return GetTable("Select Top 50 " & Ac_Pro_Sale_Field() & Ac_Pro_Sale_From_Table() & " Order By Ac_ID desc", True)


            Case Ac_Book_Type.完工区帐
                Return GetTable("Select Top 50 " & Ac_FA_Field_With_SA() & Ac_FA_From_Table_With_SA() & " Order By Ac_ID desc", True)
        End Select

    End Function


    ''' <summary>
    ''' Only the outside-warehouse book has an NG list; every other type returns Nothing. Rows with
    ''' a NULL Status_ID cannot appear in either list, because the inner join to LotStatus already
    ''' removes them. The two status filters are therefore exact complements.
    ''' </summary>
    Public Function DB_Get_Recent_50_NG() As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.在外仓库帐
                Return GetTable("Select Top 50 " & Ac_Pro_SO_Field() & Ac_Pro_SO_From_Table() & " Where Status_ID<>" & LotStatus.正常使用 & " And Status_ID<>" & LotStatus.成品备货 & " Order By Ac_ID desc", True)


        End Select

    End Function
    ''' <summary>
    ''' Keeps rows posted to title 802, 811 or 820 whose RID is NULL or 0; ISNULL maps NULL to 0 so
    ''' both count as not yet imported. With no ORDER BY, which 50 rows the database returns is not
    ''' fixed.
    ''' </summary>
    Public Function DB_Get_SO_Warehouse_Not_Imported_Sale() As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.在外仓库帐
                Return GetTable("Select Top 50 " & Ac_Pro_SO_Field2() & Ac_Pro_SO_From_Table() & " Where " & Ac_Table & ".Ac_Title_ID In (" & Ac_Title.Title_No.Title_802_Customer_Take & "," & Ac_Title.Title_No.Title_811_Customer_Backup & "," & Ac_Title.Title_No.Title_820_Stock_ZeroIn & ") And Isnull(" & Ac_Table & ".RID,0) = 0 ", True)

        End Select

    End Function
    ''' <summary>
    ''' Overload without a filter. It returns summed stock per item for the parts book and per
    ''' product version for the finished-goods book, and adds a zero-stock row for items that have
    ''' no inventory rows at all.
    ''' </summary>
    Public Function DB_Get_Inv_Good() As DataTable
        Dim SS As String
        SS = Inv_Table
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐
                Dim L As List(Of String)
                ' I5 ORs one IN subquery per parts book. For books A and B it gives "(Item_ID In
                ' (…From A)  Or Item_ID In (…From B)) ". A single book gets no parentheses. An
                ' empty list reaches the Else branch, where L(0) throws
                ' ArgumentOutOfRangeException.
                L = Bu.Get_Ac_Book_Names(Ac_Book_Type.零部件帐)
                Dim I5 As String
                If L.Count = 1 Then
                    I5 = " Item_ID In (Select Distinct Item_ID From " & L(0) & ") "
                Else
                    I5 = "(Item_ID In (Select Distinct Item_ID From " & L(0) & ") "
                    For I = 1 To L.Count - 1
                        I5 = I5 & " Or  Item_ID In (Select Distinct Item_ID From " & L(I) & ") "
                    Next
                    I5 = I5 & ") "
                End If
                ' The first half sums only normal-status stock, but the second half excludes any
                ' item with any Inv_Table row. An item whose inventory rows all have other
                ' statuses therefore appears in neither half. UNION also removes identical rows.
                DB_Get_Inv_Good = GetTable("Select I.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位, Inv As 库存  From  " & "(Select A.item_id, Sum(A.Inv_Qty) As Inv From " & SS & " As A  Where Status_id=" & LotStatus.正常使用 & " Group By a.Item_ID) As I  " & "Inner Join Item On Item.Item_ID=I.Item_ID " & " Union " & " Select Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位, 0 As 库存  From " & " Item Where " & I5 & " And Item_ID Not In (Select Distinct Item_ID From " & Inv_Table & ")", True)
            ' No query for this book type, so the result is Nothing.
            Case Ac_Book_Type.线边仓账

            Case Ac_Book_Type.成品帐

                ' Finished-goods stock is summed per PS_ID over all statuses. The zero-stock half
                ' lists only each product's current version (Product_Version = PS_Version), for
                ' products in this Bu's programs that have no inventory row. UNION ALL keeps every
                ' row.
                DB_Get_Inv_Good = GetTable("Select I.PS_ID,Product.Item_ID, Product.abb As 产品, Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,Inv As 库存 " & "From (Select PS_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & "  Group By PS_ID) As I " & "Inner Join PS_Version On PS_Version.PS_ID=I.PS_ID " & "Inner Join Product On Product.Product_ID=Ps_Version.Product_ID " & " Union All " & "Select PS_Version.PS_ID,Product.Item_ID, Product.abb As 产品, Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,0 As 库存 From Product Inner Join " & "PS_Version On Product.Product_ID=PS_Version.Product_ID  " & "And Product.Product_Version = PS_Version.PS_Version  " & "Where Product.Product_ID In  " & "(Select Product_ID From Product  " & "Inner Join Program On Program.Program_ID=Product.Program_ID " & "And Program.Bu_ID=" & Bu.ID & ") " & "And Product.Product_ID Not In (Select Distinct Product_ID From " & Inv_Table & ")", True)
        End Select
    End Function
    Public Function DB_Get_Inv_Good(Filter As String) As DataTable
        Dim SS As String
        SS = Inv_Table
        Select Case Ac_Type
            Case Ac_Book_Type.成品帐
                Dim SQL_1 As String
                ' No is a sort key. Stocked rows use WMRO.No, or 99999 when there is none.
                ' Zero-stock rows add 99999, so WMRO.No=5 sorts as 5 when stocked and as 100004
                ' when not, and a row with no WMRO entry sorts as 199998. Both halves apply the
                ' same filter, but on different ID columns.
                SQL_1 = "Select Isnull(WMRO.No,99999) As No, I.PS_ID, Product.Item_ID,Product.abb As 产品通称, Product.Product_Chinese_name As 名称,  Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,Inv As 库存 " & "From (Select PS_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & "  Group By PS_ID) As I " & "Inner Join PS_Version On PS_Version.PS_ID=I.PS_ID " & "Inner Join Product On Product.Product_ID=Ps_Version.Product_ID  " & "Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=" & 2 & " Where " & _
                         DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name", "I.PS_ID,Product.Item_ID", Filter) & _
                         " Union All " & "Select (Case When WMRO.No is null Then 99999+99999 Else WMRO.No+99999 End) As No, PS_Version.PS_ID,Product.Item_ID, Product.abb As 产品通称, Product.Product_Chinese_name As 名称, Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,0 As 库存 From Product Inner Join " & "PS_Version On Product.Product_ID=PS_Version.Product_ID  " & "And Product.Product_Version = PS_Version.PS_Version  " & "Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=" & 2 & " " & _
                         "Where Product.Product_ID In  " & "(Select Product_ID From Product  " & "Inner Join Program On Program.Program_ID=Product.Program_ID " & "And Program.Bu_ID=" & Bu.ID & ") " & "And Product.Product_ID Not In (Select Distinct Product_ID From " & Inv_Table & ")  And " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name", "PS_Version.PS_ID,Product.Item_ID", Filter)
                ' The outer SELECT orders by No while leaving it out of the returned columns. The
                ' ordering has to live here because a derived table cannot carry its own ORDER BY.
                Dim SQL_2 As String = "Select PS_ID, Item_ID,产品通称,名称,客户零件编号,版本,库存 From (" & SQL_1 & ") As XXX Order By NO "
                Return GetTable(SQL_2, True)
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ' For these books only stocked versions are returned. There is no zero-stock half
                ' and no ordering.
                DB_Get_Inv_Good = GetTable("Select I.PS_ID, Product.Item_ID,Product.abb As 产品通称, Product.Product_Chinese_name As 名称, Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,Inv As 库存 " & "From (Select PS_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & "  Group By PS_ID) As I " & "Inner Join PS_Version On PS_Version.PS_ID=I.PS_ID " & "Inner Join Product On Product.Product_ID=Ps_Version.Product_ID  " & "Where " & _
                         DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name", "I.PS_ID,Product.Item_ID", Filter), True)

            ' No query for transit, so the result is Nothing.
            Case Ac_Book_Type.在途货物帐

            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.原材料委外加工客户寄存帐
                Dim S0 As String
                ' The batch recreates #III, which collects the Item_IDs used by any book of this
                ' type, then removes those already present in Inv_Table. What remains are the
                ' items with no inventory row, which the zero-stock half of the query reads.
                S0 = " if object_id('tempdb..#III') is not null "
                S0 = S0 & " drop table #III ; "
                S0 = S0 & " Create Table #III " &
                     "([Item_ID] [bigint] NULL );"
                Dim L As List(Of String)
                L = Bu.Get_Ac_Book_Names(Ac_Type)
                For I = 0 To L.Count - 1
                    ' DISTINCT applies per book, so #III can hold repeats across books. It is only
                    ' read through IN, so the repeats do not multiply rows.
                    S0 = S0 & " Insert Into #III Select Distinct Item_ID From [" & L(I) & "]; "
                Next
                S0 = S0 & " Delete From #III Where Item_ID In (Select Distinct Item_ID From [" & Inv_Table & "]);"

                Dim S3 As String
                Dim S4 As String

                ' The Wujin form adds summed Inv_Value and a zero 库存金额 column. It has no
                ' WMRO-based ordering.
                If Wujin = True Then
                    S3 = S0 & " Select I.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格,Item_Unit As 单位, Inv As 库存,Inv_Value As 库存金额  From  " & "(Select a.item_id, Sum(a.Inv_Qty)As Inv,sum(a.Inv_Value) As Inv_Value From " & SS & " As A  Where status_id=" & LotStatus.正常使用 & " Group By a.Item_ID) As I  " & "Inner Join Item On Item.Item_ID=I.Item_ID " & " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False) & " Union " & vbCrLf & " Select Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格 ,Item_Unit As 单位, 0 As 库存,0 As Inv_Value  From  Item Where  Item_ID In (Select Item_ID From #III) " & " And " & t_Item.SQL_Item_Filter(Filter, False)
                Else
                    ' Uses the same No offsets as the finished-goods overload, but joins WMRO on
                    ' Item_ID with Ac_Book_Type_ID 1.
                    S4 = " Select Isnull(WMRO.No,99999) As No, I.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格, Item_Unit As 单位, Inv As 库存  From  " & "(Select a.item_id, Sum(a.Inv_Qty) As Inv From " & SS & " As A  Where status_id=" & LotStatus.正常使用 & " Group By a.Item_ID) As I  " & "Inner Join Item On Item.Item_ID=I.Item_ID  " & "Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=" & 1 & " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False) & " Union " & vbCrLf & " Select (Case When WMRO.No Is null Then 99999+99999 Else WMRO.No+99999 End) As No, Item.Item_ID," & "Item,Item_Name,Item_Spec2,Item_Unit As 单位, 0 As 库存  From  Item " & " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=" & 1 & " Where " & " Item.Item_ID In (Select Item_ID From #III)  And " & t_Item.SQL_Item_Filter(Filter, False)
                    S4 = "Select Item_ID,物料编码,名称,规格, 单位,库存 From (" & S4 & ") As XXX Order By No"
                    ' S0 must come first so that #III exists before the final SELECT reads it.
                    S3 = S0 & S4
                End If


                Return GetTable(S3, True)
        End Select

    End Function
End Class
