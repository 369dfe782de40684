' Builds SQL text for querying an inventory ledger table: SELECT column lists with Chinese display
' aliases, and the FROM/JOIN clauses they rely on. Each field function names columns from tables
' that only certain FROM builders join, so callers must pair them, for example Ac_Pro_Field_FA
' with Ac_Pro_FA_From_Table. Several field functions branch on Bu.IO. When it is -1 they return
' the full product column list; otherwise they delegate to Ac_Part_Field or Ac_Part_Field_With_SA.
' Columns are qualified through mAc_Table, while FROM clauses name the table through Ac_Table, and
' nothing here runs a query.
Imports DataControl

Partial Public Class Ac_Book


#Region "通用字段"

    ''' <summary>
    ''' Returns the product ledger SELECT list. It reads Account_Delivery, StandardName, Lot,
    ''' LotStatus, HR and Account_Sheet columns, which Ac_Pro_From_Table joins.
    ''' </summary>
    Public Function Ac_Pro_Field() As String
        ' The product column list is produced only when Bu.IO is exactly -1. Any other value,
        ' including 0 or 1, takes the Ac_Part_Field branch.
        If Bu.IO = -1 Then
            ' The Ac_IO cases split one quantity into two columns. A row with Ac_IO=1 and
            ' Ac_Quantity 50 shows 50 under 入库 and null under 出库, and Ac_IO=-1 does the reverse.
            ' Any other Ac_IO leaves both columns null. Null delivery values become empty strings,
            ' DT_ID 1 gives 海运, 3 gives 空运, and any other non-null value gives 其它.
            ' dbo.Get_Program_Name is evaluated only when NeedToSpecifyProgram is 1. The literal
            ' spans source lines, so its embedded line breaks become SQL whitespace.
            Ac_Pro_Field = "Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Case When Account_Sheet.NeedToSpecifyProgram=1 Then dbo.Get_Program_Name(Account_Sheet.Out_Program_ID) Else '' End As 特定项目,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,
                StandardName.ST_Name As 标准名称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位,Item.KisCode AS 金蝶编码,Product.P_KIsCODE As 金蝶客户编码," &
             mAc_Table & ".LotID,AcLotNo As 批次, Lot.Source_Name As 来源, " & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态,Ac_RecordNo As 单据号,HR.HR_Name As 仓管员,Ac_Remark As 备注,Account_Sheet.SID,Account_Sheet.ASC_ID, " &
             " (Case When Account_Delivery.Dc_No is null Then '' Else Account_Delivery.Dc_No End) As [物流号],  " &
             " (Case When Account_Delivery.Abroad is null Then '' When Account_Delivery.Abroad=0 Then '内销' Else '外销' End) As [内销/外销],  " &
             " (Case When Account_Delivery.Mass is null Then '' When Account_Delivery.Mass=1 Then '批量' Else '样品' End) As [批量/样品]," &
             " (Case When Account_Delivery.DT_ID is null Then '' When Account_Delivery.DT_ID=1 Then '海运' When Account_Delivery.DT_ID=3 Then '空运' Else '其它' End) As [运输方式], " &
             " Account_Delivery.Contract_No As [海运/空运合同号]," &
             " Account_Delivery.Delivery_ID, " &
             " (Case When Account_Sheet.Audit=1 Then '已锁' Else '' End) As 审核锁定," & mAc_Table & ".op_date,
            Isnull(FA_Marked,0) As 审核标记, FA_Description As 审核备注 "

        Else
            ' The result then comes entirely from Ac_Part_Field, so the caller's FROM clause must
            ' supply whatever that list references.
            Ac_Pro_Field = Ac_Part_Field()
        End If
    End Function

    ''' <summary>
    ''' Accounting-audit variant of Ac_Pro_Field. It puts audit columns from FA_Source, FA_IO,
    ''' FAS_Title and the FA_Bu alias before the ledger columns, so it needs a FROM clause that
    ''' joins those tables, as Ac_Pro_FA_From_Table and Ac_Part_FA_From_Table do.
    ''' </summary>
    Public Function Ac_Pro_Field_FA() As String
        If Bu.IO = -1 Then
            ' Every row is stamped with the book identity: ID as Ac_Book_ID, DC.Str_Y(Ac_Table) as
            ' Ac_Table, and Name as the 帐本 string literal. Each apostrophe in Name is doubled, so
            ' a name A'B is emitted as 'A''B' and stays one literal.
            Ac_Pro_Field_FA = "
        FA_Source.Item_Source As 来源类别,FA_IO.FA_IO As 收发存定义,
         FAS_Title.FAS_Title As 会计核算科目,
        FA_Bu.Bu_Name As 发生车间, 
        isnull(FA_Marked,0) As 审核标记,
        FA_Description AS 会计审核备注,
        FA_Editor As 审核会计, FA_opTime As 审核日期,
        " & ID & " As Ac_Book_ID,
        " & DC.Str_Y(Ac_Table) & " As Ac_Table,
        '" & Replace(Name, "'", "''") & "' As 帐本,Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Case When Account_Sheet.NeedToSpecifyProgram=1 Then dbo.Get_Program_Name(Account_Sheet.Out_Program_ID) Else '' End As 特定项目,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,StandardName.ST_Name  as 标准名称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," & mAc_Table & ".LotID,Lot.Source_Name As 来源, AcLotNo As 批次, " & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态,Ac_RecordNo As 单据号,HR.HR_Name As 仓管员,Ac_Remark As 备注,Account_Sheet.SID,Account_Sheet.ASC_ID, " &
        " (Case When Account_Delivery.Dc_No is null Then '' Else Account_Delivery.Dc_No End) As [物流号],  " &
        " (Case When Account_Delivery.Abroad is null Then '' When Account_Delivery.Abroad=0 Then '内销' Else '外销' End) As [内销/外销],  " &
        " (Case When Account_Delivery.Mass is null Then '' When Account_Delivery.Mass=1 Then '批量' Else '样品' End) As [批量/样品]," &
        " (Case When Account_Delivery.DT_ID is null Then '' When Account_Delivery.DT_ID=1 Then '海运' When Account_Delivery.DT_ID=3 Then '空运' Else '其它' End) As [运输方式], " &
        " Account_Delivery.Contract_No As [海运/空运合同号]," &
        " Account_Delivery.Delivery_ID, " &
        " (Case When Account_Sheet.Audit=1 Then '已锁' Else '' End) As 审核锁定," & mAc_Table & ".op_date,Item.KisCode AS 金蝶编码,Product.P_KISCODE AS 金蝶客户编码 "

        Else
            ' For any Bu.IO other than -1, this function and Ac_Pro_Field return identical text.
            Ac_Pro_Field_FA = Ac_Part_Field()
        End If
    End Function

    ''' <summary>
    ''' SA variant that adds SA_Des as 区域 and Account_Delivery.TrackNo as 跟踪号, and qualifies Ac_ID
    ''' and Ac_Date with mAc_Table. Ac_Pro_From_Table_With_SA joins StandardName and
    ''' Account_Delivery, which this list reads.
    ''' </summary>
    Public Function Ac_Pro_Field_With_SA() As String
        If Bu.IO = -1 Then
            ' The column order differs from Ac_Pro_Field: 标准名称 comes after ASC_ID and there is no
            ' 金蝶编码 before LotID. Code that reads result columns by position must not assume the
            ' two lists line up. The Ac_IO quantity split works as in Ac_Pro_Field.
            Ac_Pro_Field_With_SA = mAc_Table & ".Ac_ID," & mAc_Table & ".Ac_Date As 日期," & mAc_Table & ".SA_Des As 区域, " & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Case When Account_Sheet.NeedToSpecifyProgram=1 Then dbo.Get_Program_Name(Account_Sheet.Out_Program_ID) Else '' End As 特定项目,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," & mAc_Table & ".LotID,Lot.Source_Name As 来源, AcLotNo As 批次, " & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态,Ac_RecordNo As 单据号,HR.HR_Name As 仓管员,Ac_Remark As 备注,Account_Sheet.SID,Account_Sheet.ASC_ID,StandardName.ST_Name  as 标准名称," &
        " (Case When Account_Delivery.Dc_No is null Then '' Else Account_Delivery.Dc_No End) As [物流号],  " &
        " (Case When Account_Delivery.Abroad is null Then '' When Account_Delivery.Abroad=0 Then '内销' Else '外销' End) As [内销/外销],  " &
        " (Case When Account_Delivery.Mass is null Then '' When Account_Delivery.Mass=1 Then '批量' Else '样品' End) As [批量/样品]," &
        " (Case When Account_Delivery.DT_ID is null Then '' When Account_Delivery.DT_ID=1 Then '海运' When Account_Delivery.DT_ID=3 Then '空运' Else '其它' End) As [运输方式], " &
        " Account_Delivery.Contract_No As [海运/空运合同号]," &
        " Account_Delivery.Delivery_ID,Account_Delivery.TrackNo As 跟踪号, " &
        " (Case When Account_Sheet.Audit=1 Then '已锁' Else '' End) As 审核锁定," & mAc_Table & ".op_date,Item.KisCode AS 金蝶编码,Product.P_KISCODE AS 金蝶客户编码,
        isnull(FA_Marked,0) As 审核标记,
        FA_Description AS 会计审核备注 "
        Else
            ' Non -1 values use Ac_Part_Field_With_SA, not Ac_Part_Field.
            Ac_Pro_Field_With_SA = Ac_Part_Field_With_SA()
        End If
    End Function
    ''' <summary>
    ''' Has no Bu.IO branch, so it always returns the sales-valuation list. It reads Currency and
    ''' the Manu_SV columns, which Ac_Pro_From_Table_Manu_SV supplies, and it references no
    ''' Account_Delivery column, matching that FROM clause.
    ''' </summary>
    Public Function Ac_Pro_Field_Manu_SV() As String
        ' 人民币金额 is Manu_SV_Current_ToRMB times Manu_SV_ValuePlusTax. A rate of 7 and a
        ' tax-inclusive value of 100 give 700, and a null in either factor gives null.
        ' Manu_SV_PricePlusTax is aliased without As, which SQL accepts.
        Ac_Pro_Field_Manu_SV = "Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Case When Account_Sheet.NeedToSpecifyProgram=1 Then dbo.Get_Program_Name(Account_Sheet.Out_Program_ID) Else '' End As 特定项目,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,StandardName.ST_Name  as 标准名称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位,Item.KisCode AS 金蝶编码," &
        mAc_Table & ".LotID,AcLotNo As 批次, " & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态,Ac_RecordNo As 单据号,HR.HR_Name As 仓管员,Ac_Remark As 备注,Account_Sheet.SID, " & ID & " As Ac_Book_ID,
        " & DC.Str_Y(Ac_Table) & " As Ac_Table,
        '" & Replace(Name, "'", "''") & "' As 帐本," &
        " " & mAc_Table & ".op_date, 
        Manu_SV_Price As 销售不含税单价, Manu_SV_PricePlusTax 销售含税单价, Manu_SV_TaxRate As 税率, 
        Manu_SV_Value As 不含税金额, Manu_SV_ValuePlusTax As 含税金额,
        Currency.Currency As 销售币种, Manu_SV_Current_ToRMB As 汇率, Manu_SV_Current_ToRMB*Manu_SV_ValuePlusTax As 人民币金额 "

    End Function

#End Region

#Region "From Table"

    ''' <summary>
    ''' FROM clause for Ac_Pro_Field_Manu_SV. The inner joins on Item, Item_Version, Product,
    ''' PS_Version, Lot, LotStatus and Ac_Title drop any ledger row whose key finds no match.
    ''' StandardName, In_Title and Currency are left joins, so a missing lookup only yields nulls.
    ''' </summary>
    Public Function Ac_Pro_From_Table_Manu_SV() As String
        ' WITH (NOLOCK) reads without taking shared locks, so results can include uncommitted
        ' changes. The DC.Join and DC.LeftJoin results are concatenated directly between literal
        ' clauses, each of which starts with a space.
        Ac_Pro_From_Table_Manu_SV = " From " & Ac_Table & " Inner Join Item With (NoLock) On Item.Item_ID=" & Ac_Table & ".Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=" & Ac_Table & ".IV_ID " &
        " Inner Join Product With (NoLock) On Product.Product_ID=" & Ac_Table & ".Product_ID " &
        " Left Join StandardName On product.stp_id = StandardName.stp_id" &
        " Inner Join PS_Version With (NoLock) On PS_Version.PS_ID=" & Ac_Table & ".PS_ID " &
        " Inner Join Lot With (NoLock) On Lot.LotID=" & Ac_Table & ".LotID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID " &
        DC.Join(Ac_Table, "Account_Sheet", "SID") &
        DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID") &
        " Left Join Ac_Title As In_Title On Lot.In_Title_ID=In_Title.Ac_Title_ID " &
         " Left Join Currency On Currency.CID=Manu_SV_Current "
    End Function

    ''' <summary>
    ''' Field list for Ac_FA_From_Table_With_SA, where Product and PS_Version are left joins. The
    ''' Isnull calls make 名称 and 物料编码 fall back to Item.Item_Name and Item.Item when a row has no
    ''' matching product, and 版本 comes from Item_Version rather than PS_Version.
    ''' </summary>
    Public Function Ac_FA_Field_With_SA() As String
        ' There is no Bu.IO branch. Every table this list reads must be present in the paired FROM
        ' clause; it reads no Lot, LotStatus or Account_Delivery columns, and
        ' Ac_FA_From_Table_With_SA does not join those tables.
        Ac_FA_Field_With_SA = mAc_Table & ".Ac_ID," & mAc_Table & ".Ac_Date As 日期," & mAc_Table & ".SA_Des As 区域, " & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Isnull(Product.Product_Chinese_Name,Item.Item_Name) As 名称, 
                                Isnull(Product.Product_PartNo, Item.Item) As 物料编码,
                                Product.Abb As 产品通称,
                                Item_Version.Item_Version As 版本, Item.Item_DrawNo As 图号,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位,AcLotNo As 批次, " & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方,Ac_RecordNo As 单据号,HR.HR_Name As 仓管员,Ac_Remark As 备注,Account_Sheet.SID," &
        mAc_Table & ".op_date,Item.KisCode AS 金蝶编码 "
    End Function
    ''' <summary>
    ''' Standard product FROM clause, used with Ac_Pro_Field. It also joins Item_Type,
    ''' Fi_Program_Type, WM_Application and the OutIt alias, none of which Ac_Pro_Field selects.
    ''' Removing them leaves that list intact but breaks any other text that names them. Item_Type
    ''' is an inner join, so a row whose Item_Type_ID has no match is excluded.
    ''' </summary>
    Public Function Ac_Pro_From_Table() As String
        ' Joins whose ON clause names Account_Sheet appear only after the DC.Join call given
        ' "Account_Sheet", and In_Title follows Lot. SQL Server rejects an ON clause that names a
        ' table not yet introduced, so keep this order when inserting joins.
        Ac_Pro_From_Table = " From " & Ac_Table & " Inner Join Item With (NoLock) On Item.Item_ID=" & Ac_Table & ".Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=" & Ac_Table & ".IV_ID " &
        " Inner Join Product With (NoLock) On Product.Product_ID=" & Ac_Table & ".Product_ID " &
        " Left Join StandardName On product.stp_id = StandardName.stp_id" &
        " Inner Join PS_Version With (NoLock) On PS_Version.PS_ID=" & Ac_Table & ".PS_ID " &
        " Inner Join Lot With (NoLock) On Lot.LotID=" & Ac_Table & ".LotID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " & " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " & " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID " &
        DC.Join(Ac_Table, "Account_Sheet", "SID") &
        " Left Join Fi_Program_Type On Account_Sheet.OutFPT_ID=Fi_Program_Type.FPT_ID " &
        DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID") &
        " Left Join WM_Application On Account_Sheet.WM_ApplicationID=WM_Application.ApplicationNo " &
        " Left Join Item As OutIt With (NoLock) On Account_Sheet.OutItem_ID=OutIt.Item_ID " &
        DC.LeftJoin(Ac_Table, "Account_Delivery", "Delivery_ID") & " " &
        " Left Join Ac_Title As In_Title On Lot.In_Title_ID=In_Title.Ac_Title_ID "
    End Function

    ''' <summary>
    ''' Ac_Pro_From_Table without the WM_Application join, plus left joins to FA_IO, FA_Source,
    ''' FAS_Title and Bu as FA_Bu. These are keyed by the ledger row's FAT_ID, FAI_ID, FAS_ID and
    ''' FA_Bu_ID. Because they are left joins, rows not yet classified are kept and show null in the
    ''' Ac_Pro_Field_FA audit columns.
    ''' </summary>
    Public Function Ac_Pro_FA_From_Table() As String
        ' The last four joins sit in one multi-line literal, so their line breaks become part of
        ' the SQL text.
        Ac_Pro_FA_From_Table = " From " & Ac_Table & " Inner Join Item With (NoLock) On Item.Item_ID=" & Ac_Table & ".Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=" & Ac_Table & ".IV_ID " &
        " Inner Join Product With (NoLock) On Product.Product_ID=" & Ac_Table & ".Product_ID " &
        " Left Join StandardName On product.stp_id = StandardName.stp_id" &
        " Inner Join PS_Version With (NoLock) On PS_Version.PS_ID=" & Ac_Table & ".PS_ID " &
        " Inner Join Lot With (NoLock) On Lot.LotID=" & Ac_Table & ".LotID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " & " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " & " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID " &
        DC.Join(Ac_Table, "Account_Sheet", "SID") &
        " Left Join Fi_Program_Type On Account_Sheet.OutFPT_ID=Fi_Program_Type.FPT_ID " &
        DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID") &
        " Left Join Item As OutIt With (NoLock) On Account_Sheet.OutItem_ID=OutIt.Item_ID " &
        DC.LeftJoin(Ac_Table, "Account_Delivery", "Delivery_ID") & " " &
        " Left Join Ac_Title As In_Title On Lot.In_Title_ID=In_Title.Ac_Title_ID " &
        " Left Join FA_IO On FA_IO.FAT_ID=[" & Ac_Table & "].FAT_ID 
          Left Join FA_Source On FA_Source.FAI_ID=[" & Ac_Table & "].FAI_ID 
          Left Join FAS_Title On FAS_Title.FAS_ID=[" & Ac_Table & "].FAS_ID 
          Left Join Bu As FA_Bu On FA_Bu.Bu_ID=[" & Ac_Table & "].FA_Bu_ID "

    End Function


    ''' <summary>
    ''' FROM clause for Ac_Pro_Field_With_SA. It adds Fi_Standard_Product_Type and joins
    ''' StandardName only after Account_Sheet. It has no WM_Application join, so text that names
    ''' WM_Application cannot use it.
    ''' </summary>
    Public Function Ac_Pro_From_Table_With_SA() As String
        ' Only the inner joins up to Ac_Title filter rows. Everything joined after Account_Sheet
        ' is a left join that yields nulls when unmatched.
        Ac_Pro_From_Table_With_SA = " From " & Ac_Table & " Inner Join Item With (NoLock) On Item.Item_ID=" & Ac_Table & ".Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=" & Ac_Table & ".IV_ID " &
        " Inner Join Product With (NoLock) On Product.Product_ID=" & Ac_Table & ".Product_ID " &
        " Inner Join PS_Version With (NoLock) On PS_Version.PS_ID=" & Ac_Table & ".PS_ID " &
        " Inner Join Lot With (NoLock) On Lot.LotID=" & Ac_Table & ".LotID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " &
        " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID " &
         DC.Join(Ac_Table, "Account_Sheet", "SID") &
        " Left Join Item As OutIT With (NoLock) On Account_Sheet.OutItem_ID=OutIT.Item_ID " &
        " Left Join Fi_Program_Type On Account_Sheet.OutFPT_ID=Fi_Program_Type.FPT_ID " &
        " Left Join StandardName On product.stp_id = StandardName.stp_id " &
        DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID") &
         DC.LeftJoin(Ac_Table, "Account_Delivery", "Delivery_ID") &
        "  Left Join Fi_Standard_Product_Type On Account_Sheet.Fi_Product_Type_ID=Fi_Standard_Product_Type.[FiPT_ID] " &
        " Left Join Ac_Title As In_Title On In_Title.Ac_Title_ID= Lot.In_Title_ID "
    End Function

    ''' <summary>
    ''' Lean FROM clause for Ac_FA_Field_With_SA. Product and PS_Version are left joins, so ledger
    ''' rows without a product still appear. Lot, LotStatus and Account_Delivery are not joined, so
    ''' field lists that read them fail with it.
    ''' </summary>
    Public Function Ac_FA_From_Table_With_SA() As String
        Ac_FA_From_Table_With_SA = " From " & Ac_Table & " Inner Join Item With (NoLock) On Item.Item_ID=" & Ac_Table & ".Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=" & Ac_Table & ".IV_ID " &
        " Left Join Product With (NoLock) On Product.Product_ID=" & Ac_Table & ".Product_ID " &
        " Left Join PS_Version With (NoLock) On PS_Version.PS_ID=" & Ac_Table & ".PS_ID " &
        " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = " & Ac_Table & ".Ac_Title_ID " &
         DC.Join(Ac_Table, "Account_Sheet", "SID") &
        DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID")
    End Function
    ''' <summary>
    ''' Part FROM clause with the table name bracketed and NOLOCK applied to the ledger table
    ''' itself. Product is not joined, so any field list used with it must not reference Product
    ''' columns. It is declared without As String, so it returns the text as Object.
    ''' </summary>
    Public Function Ac_Part_From_Table()
        ' Lot is inner-joined before the In_Title join that references Lot.In_Title_ID. An
        ' unmatched LotID removes the row, while an unmatched In_Title leaves nulls.
        Ac_Part_From_Table = " From [" & Ac_Table & "] With (NoLock) " &
        " Inner Join Item With (NoLock) On Item.Item_ID=[" & Ac_Table & "].Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=[" & Ac_Table & "].IV_ID " &
         " Inner Join Account_Sheet With (NoLock) On Account_Sheet.SID=[" & Ac_Table & "].SID " &
        " Left Join Item As OutIt With (NoLock) On OutIt.Item_ID=Account_Sheet.OutItem_ID " &
         " Left Join Fi_Program_Type On Account_Sheet.OutFPT_ID=Fi_Program_Type.FPT_ID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " &
        " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = [" & Ac_Table & "].Ac_Title_ID " &
        " Inner Join Lot With (NoLock) On Lot.LotID = [" & Ac_Table & "].LotID " &
        DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID") &
        " Left Join Fi_Standard_Product_Type On Account_Sheet.Fi_Product_Type_ID=Fi_Standard_Product_Type.[FiPT_ID] " &
        " Left Join Ac_Title As In_Title On In_Title.Ac_Title_ID=Lot.In_Title_ID " &
        " Left Join WM_Application As WM_Application On WM_Application.ApplicationNo=Account_Sheet.WM_ApplicationID "
    End Function

    ''' <summary>
    ''' Same inner joins as Ac_Part_From_Table, but without Fi_Program_Type,
    ''' Fi_Standard_Product_Type, In_Title and WM_Application. Text that names those tables fails
    ''' with this clause.
    ''' </summary>
    Public Function Ac_Part_From_Table_Public()
        Ac_Part_From_Table_Public = " From [" & Ac_Table & "] With (NoLock) " &
        " Inner Join Item With (NoLock) On Item.Item_ID=[" & Ac_Table & "].Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=[" & Ac_Table & "].IV_ID " &
         " Inner Join Account_Sheet With (NoLock) On Account_Sheet.SID=[" & Ac_Table & "].SID " &
        " Left Join Item As OutIt With (NoLock) On OutIt.Item_ID=Account_Sheet.OutItem_ID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " &
        " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = [" & Ac_Table & "].Ac_Title_ID " &
        " Inner Join Lot With (NoLock) On Lot.LotID = [" & Ac_Table & "].LotID " & DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID")
    End Function

    ''' <summary>
    ''' FA part FROM clause. It adds the FA lookups, Bu aliased LotAcBook through Lot.LotAc_Book_ID,
    ''' and two temp tables. #LotSource2 and #SupplierInvoice must already exist in the same
    ''' connection's session when the query runs; otherwise SQL Server reports an invalid object
    ''' name.
    ''' </summary>
    Public Function Ac_Part_FA_From_Table()
        ' #SupplierInvoice is matched on this book's ID concatenated as text plus the row's Ac_ID.
        ' For ID 12 and Ac_ID 345 it picks invoice rows with PV_Ac_Book_ID=12 and PV_Ac_ID=345. As
        ' a left join, it leaves nulls when there is no invoice and can repeat a ledger row when
        ' several match.
        Ac_Part_FA_From_Table = " From [" & Ac_Table & "] With (NoLock) " &
        " Inner Join Item With (NoLock) On Item.Item_ID=[" & Ac_Table & "].Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=[" & Ac_Table & "].IV_ID " &
         " Inner Join Account_Sheet With (NoLock) On Account_Sheet.SID=[" & Ac_Table & "].SID " &
        " Left Join Item As OutIt With (NoLock) On OutIt.Item_ID=Account_Sheet.OutItem_ID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " &
        " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = [" & Ac_Table & "].Ac_Title_ID " &
        " Inner Join Lot With (NoLock) On Lot.LotID = [" & Ac_Table & "].LotID " &
        DC.LeftJoin("Account_Sheet", "HR", "Warehouse", "HR_ID") &
         " Left Join Ac_Title As In_Title On In_Title.Ac_Title_ID=Lot.In_Title_ID " &
         " Left Join FA_IO On FA_IO.FAT_ID=[" & Ac_Table & "].FAT_ID 
          Left Join FA_Source On FA_Source.FAI_ID=[" & Ac_Table & "].FAI_ID 
          Left Join FAS_Title On FAS_Title.FAS_ID=[" & Ac_Table & "].FAS_ID 
          Left Join Bu As FA_Bu On FA_Bu.Bu_ID=[" & Ac_Table & "].FA_Bu_ID 
          Left Join Bu_Ac As LotAcBook On LotAcBook.Ac_Book_ID=Lot.LotAc_Book_ID 
          Left Join #LotSource2 On #LotSource2.LotID=[" & Ac_Table & "].LotID 
          Left Join #SupplierInvoice On #SupplierInvoice.PV_Ac_Book_ID=" & ID & " And #SupplierInvoice.PV_Ac_ID=Ac_ID "
    End Function

    ''' <summary>
    ''' SA part variant. It joins HR directly with NOLOCK on Account_Sheet.Warehouse instead of
    ''' through DC.LeftJoin, and takes OutIT from Account_Sheet.OutItem_ID.
    ''' </summary>
    Public Function Ac_Part_From_Table_With_SA()
        ' Lot is an inner join here, placed before LotStatus, so rows whose LotID has no Lot
        ' record are dropped.
        Ac_Part_From_Table_With_SA = " From [" & Ac_Table & "] With (NoLock) " &
        " Inner Join Item With (NoLock) On Item.Item_ID=[" & Ac_Table & "].Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=[" & Ac_Table & "].IV_ID " &
         " Inner Join Account_Sheet With (NoLock) On Account_Sheet.SID=[" & Ac_Table & "].SID " &
        " Inner Join Lot With (NoLock) On Lot.LotID=[" & Ac_Table & "].LotID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " &
        " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = [" & Ac_Table & "].Ac_Title_ID " &
        " Left Join Item As OutIT With (NoLock) On Account_Sheet.OutItem_ID=OutIT.Item_ID " &
        " Left Join HR With (NoLock) On Account_Sheet.Warehouse=HR.HR_ID " &
        " Left Join Fi_Program_Type On Account_Sheet.OutFPT_ID=Fi_Program_Type.FPT_ID " &
        " Left Join Fi_Standard_Product_Type On Account_Sheet.Fi_Product_Type_ID=Fi_Standard_Product_Type.[FiPT_ID] " &
        " Left Join Ac_Title As In_Title On Lot.In_Title_ID=In_Title.Ac_Title_ID "
    End Function
    ''' <summary>
    ''' MP variant. OutIT comes from MPI_WC.Item_ID, reached through Account_Sheet.MPIWC_ID, rather
    ''' than from Account_Sheet.OutItem_ID.
    ''' </summary>
    Public Function Ac_Part_From_Table_With_MP()
        ' MPI_WC, PShift and OutIT are all left joins. A sheet with no MPIWC_ID match keeps its
        ' row with null shift and item columns. PShift must follow MPI_WC because its ON clause
        ' reads MPI_WC.PShift_ID.
        Ac_Part_From_Table_With_MP = " From [" & Ac_Table & "] With (NoLock) " &
        " Inner Join Item With (NoLock) On Item.Item_ID=[" & Ac_Table & "].Item_ID " &
        " Inner Join Item_Version With (NoLock) On Item_Version.IV_ID=[" & Ac_Table & "].IV_ID " &
         " Inner Join Account_Sheet With (NoLock) On Account_Sheet.SID=[" & Ac_Table & "].SID " &
        " Inner Join Lot With (NoLock) On Lot.LotID=[" & Ac_Table & "].LotID " &
        " Inner Join LotStatus On [" & Ac_Table & "].Status_ID=LotStatus.LotStatus_ID " &
        " Inner Join Item_Type On Item.Item_Type_ID=Item_Type.Item_Type_ID " &
        " Inner Join Ac_Title On Ac_Title.Ac_Title_ID = [" & Ac_Table & "].Ac_Title_ID " &
        " Left Join MPI_WC With (NoLock) On Account_Sheet.MPIWC_ID=MPI_WC.MPIWC_ID " &
        " Left Join PShift On MPI_WC.PShift_ID=PShift.PShift_ID " &
        " Left Join Item As OutIT With (NoLock) On MPI_WC.Item_ID=OutIT.Item_ID " &
        " Left Join HR With (NoLock) On Account_Sheet.Warehouse=HR.HR_ID " &
        " Left Join Fi_Program_Type On Account_Sheet.OutFPT_ID=Fi_Program_Type.FPT_ID " &
        " Left Join Fi_Standard_Product_Type On Account_Sheet.Fi_Product_Type_ID=Fi_Standard_Product_Type.[FiPT_ID] " &
        " Left Join Ac_Title As In_Title On Lot.In_Title_ID=In_Title.Ac_Title_ID "
    End Function

    ''' <summary>
    ''' SO list, selected when Bu.IO is -1. It reads Program.Pm_Code and the table named by
    ''' Bu.Lot_Table, so the FROM clause used with it must provide both, together with
    ''' Account_Delivery and HR.
    ''' </summary>
    Public Function Ac_Pro_SO_Field() As String
        If Bu.IO = -1 Then
            ' The result starts empty and is extended by each following assignment.
            Ac_Pro_SO_Field = ""
            ' SID is taken from mAc_Table rather than from Account_Sheet. Sub_Entity_Name is
            ' exposed as 生产基地, and LotDate is exposed from the Bu.Lot_Table table.
            Ac_Pro_SO_Field = Ac_Pro_SO_Field & " Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目," & mAc_Table & ".Product_ID," & mAc_Table & ".PS_ID," & mAc_Table & ".Item_ID," & mAc_Table & ".IV_ID,Program.Pm_Code As 项目代码,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本,(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," & mAc_Table & ".LotID,AcLotNo As 批次, " & Bu.Lot_Table & ".LotDate As 批次入库日期," & mAc_Table & ".Ac_Entity,Ac_Entity_Name As 发生方, " & mAc_Table & ".Sub_Entity_Name As 生产基地,LotStatus.LotStatus As 状态,Ac_RecordNo As 单据号,Ac_Remark As 备注," & mAc_Table & ".SID, "
            ' HR.HR_Name is labeled 操作者 here, while the other lists call the same column 仓管员.
            Ac_Pro_SO_Field = Ac_Pro_SO_Field & "HR.HR_Name As 操作者, "
            ' 物流号 here comes from TrackNo, with null shown as an empty string. The other lists
            ' fill 物流号 from Dc_No and show TrackNo as 跟踪号, so the same header holds different
            ' data.
            Ac_Pro_SO_Field = Ac_Pro_SO_Field & " (Case When Account_Delivery.TrackNo is null Then '' Else Account_Delivery.TrackNo End) As [物流号],  "
            ' Delivery_Date is not wrapped, so rows without a delivery show null rather than an
            ' empty string.
            Ac_Pro_SO_Field = Ac_Pro_SO_Field & " Account_Delivery.Delivery_Date  As [发出日期],  "
            ' Item.KisCode has no alias, so it appears under the column name KisCode instead of
            ' 金蝶编码. The trailing space keeps it separate from whatever the caller appends.
            Ac_Pro_SO_Field = Ac_Pro_SO_Field & " " & mAc_Table & ".op_date,Item.KisCode "

        Else
            ' Non -1 values reuse Ac_Part_Field, the same list the product functions fall back to.
            Ac_Pro_SO_Field = Ac_Part_Field()
        End If
    End Function

#End Region


End Class
