' Loads account books from Bu_Ac rows and builds the SQL that reads and maintains each book's
' ledger table, whose name is held in Ac_Table and is concatenated into every statement. The
' constructors fill the backing fields from a DataRow, and the shared finders build a book from
' the newest matching active row. Lot_Out_Ac spreads an outgoing quantity over a lot's existing
' outgoing ledger rows. The field-list functions return SELECT column lists only; the caller must
' supply a FROM clause that joins every table and alias they name, and Ac_Part_Wujin_From_Sql is
' the matching FROM clause for Ac_Part_Wujin_Field.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports DataControl

Partial Public Class Ac_Book

    ''' <summary>
    ''' Builds a book from a Bu_Ac row and resolves the owning Bu from the row's Bu_ID. Ac_Book_ID,
    ''' Active, Name, Ac_Type, Ac_Table and Inv_Table are converted directly, so a DBNull in any of
    ''' them throws an InvalidCastException; every other column goes through DC.Isnull with a
    ''' fallback.
    ''' </summary>
    Public Sub New(ByVal drAC As DataRow)
        mBu = ERP_RALDATEC.RALDATECGroup.GetBu(drAC.Item("Bu_ID"))
        mID = CLng(drAC.Item("Ac_Book_ID"))
        mActive = CBool(drAC.Item("Active"))
        mName = CStr(drAC.Item("Name"))
        mAc_Type = CInt(drAC.Item("Ac_Type"))
        mAc_Table = CStr(drAC.Item("Ac_Table"))
        mInv_Table = CStr(drAC.Item("Inv_Table"))
        mWujin = CBool(DC.Isnull(drAC.Item("wujin"), False))

        ' A missing start or end date falls back to the fixed literal dates, so the fields always
        ' hold a date.
        mStartDate = DC.Isnull(drAC.Item("StartDate"), #9/30/2007#)
        mEndDate = DC.Isnull(drAC.Item("EndDate"), #12/30/2050#)
        '备注有可能为null
        mRemark = DC.Isnull(drAC.Item("Remark"), "")
        ' Book_Year and RID fall back to 0 when null; the op_ dates use the same fallbacks as
        ' StartDate and EndDate.
        mBook_Year = DC.Isnull(drAC.Item("Book_Year"), 0)
        RID = DC.Isnull(drAC.Item("RID"), 0)
        mOP_StartDate = CDate(DC.Isnull(drAC("op_StartDate"), #9/30/2007#))
        mOP_EndDate = CDate(DC.Isnull(drAC("op_EndDate"), #12/30/2050#))
    End Sub

    ''' <summary>
    ''' Returns the book name, so lists and string conversions that call ToString show the name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Same mapping as the DataRow-only constructor, but it uses the Bu passed in instead of
    ''' looking it up by Bu_ID. The caller must pass the Bu that the row belongs to, because Bu_ID
    ''' is never read here.
    ''' </summary>
    Public Sub New(ByVal iBu As Bu, ByVal drAC As DataRow)
        mBu = iBu
        mID = CLng(drAC.Item("Ac_Book_ID"))
        mActive = CBool(drAC.Item("Active"))
        mName = CStr(drAC.Item("Name"))
        mAc_Type = CInt(drAC.Item("Ac_Type"))
        mAc_Table = CStr(drAC.Item("Ac_Table"))
        mInv_Table = CStr(drAC.Item("Inv_Table"))
        mWujin = CBool(DC.Isnull(drAC.Item("wujin"), False))
        mStartDate = DC.Isnull(drAC.Item("StartDate"), #9/30/2007#)
        mEndDate = DC.Isnull(drAC.Item("EndDate"), #12/30/2050#)
        '备注有可能为null
        mRemark = DC.Isnull(drAC.Item("Remark"), "")

        mBook_Year = DC.Isnull(drAC.Item("Book_Year"), 0)
        RID = DC.Isnull(drAC.Item("RID"), 0)
        mOP_StartDate = CDate(DC.Isnull(drAC("op_StartDate"), #9/30/2007#))
        mOP_EndDate = CDate(DC.Isnull(drAC("op_EndDate"), #12/30/2050#))
    End Sub

    ''' <summary>
    ''' Splits BoxOut across this book's outgoing rows for the lot, newest first. Each row gets the
    ''' smaller of its own outgoing quantity and what is still left. Example: BoxOut 10 with OutQty
    ''' 4, 3, 8 (newest first) gives 4, 3, 3. The list is then reversed to 3, 3, 4, oldest first. If
    ''' the rows total less than BoxOut, every row is used in full and the rest is not allocated. No
    ''' matching rows gives an empty list.
    ''' </summary>
    Friend Function Lot_Out_Ac(ByVal lotID As Long, ByVal BoxOut As Decimal) As List(Of t_AcPart)

        Dim mTable As String = Me.Ac_Table
        ' Outgoing rows are those where Ac_IO*Ac_Quantity is negative. Negating that product makes
        ' OutQty a positive quantity.
        Dim dtOpen As DataTable = DC.GetTable("Select *, -Ac_IO*Ac_Quantity As OutQty From [" & mTable & "] Where LotID=" & lotID & " And Ac_IO * Ac_Quantity<0 Order By SID Desc ", True)
        Dim qty As Decimal
        Dim n As Decimal = BoxOut
        Dim aps As New List(Of t_AcPart)
        Dim SumQ As Decimal
        For i As Integer = 0 To dtOpen.Rows.Count - 1
            Dim r As DataRow = dtOpen.Rows(i)
            SumQ = r("OutQty")
            ' With BoxOut at 0, the first row still matches here and adds a part with quantity 0.
            If SumQ >= n Then
                qty = n
            Else
                qty = SumQ
            End If
            ' Each part copies its source row; only f_Ac_Quantity is overwritten with the
            ' allocated amount.
            Dim oAP As New t_AcPart(mTable, r)
            oAP.f_Ac_Quantity = qty
            aps.Add(oAP)
            n = n - qty
            If n <= 0 Then
                Exit For
            End If
        Next
        ' Rows were read newest first (SID descending), so reversing returns the allocation oldest
        ' first.
        aps.Reverse()
        Return aps
    End Function

    ''' <summary>
    ''' Same allocation as the instance version, but across several books in list order. Each book's
    ''' rows are taken newest first, and the result is not reversed. Example: BoxOut 5, book A row
    ''' OutQty 2, book B rows OutQty 4 and 1 gives A:2 then B:3.
    ''' </summary>
    Shared Function Lot_Out_Ac(ByVal AcBooks As List(Of Ac_Book), ByVal lotID As Long, ByVal BoxOut As Decimal) As List(Of t_AcPart)
        Dim qty As Decimal
        Dim n As Decimal = BoxOut
        Dim aps As New List(Of t_AcPart)
        Dim SumQ As Decimal
        Dim mTable As String
        For j As Integer = 0 To AcBooks.Count - 1
            ' Stops before opening another book once the quantity is used up. The Count check
            ' means a BoxOut of 0 or less still scans books until one yields a row.
            If n <= 0 AndAlso aps.Count > 0 Then
                Exit For
            End If
            mTable = AcBooks(j).Ac_Table
            Dim dtOpen As DataTable = DC.GetTable("Select *, -Ac_IO*Ac_Quantity As OutQty From [" & mTable & "] Where LotID=" & lotID & " And Ac_IO * Ac_Quantity<0 Order By SID Desc ", True)
            For i As Integer = 0 To dtOpen.Rows.Count - 1
                Dim r As DataRow = dtOpen.Rows(i)
                SumQ = r("OutQty")
                If SumQ >= n Then
                    qty = n
                Else
                    qty = SumQ
                End If
                Dim oAP As New t_AcPart(mTable, r)
                oAP.f_Ac_Quantity = qty
                aps.Add(oAP)
                n = n - qty
                If n <= 0 Then
                    Exit For
                End If
            Next
        Next

        Return aps
    End Function

    ''' <summary>
    ''' Replaces any existing title collection with a new one built for this book.
    ''' </summary>
    Public Sub Load_Ac_Titles()
        mAc_Titles = New Ac_Titles(Me)
    End Sub

    ''' <summary>
    ''' Linear search by ID through Ac_Titles. When nothing matches, it returns a new Ac_Title made
    ''' by casting the ID to Title_No and bound to this book, so the result is never Nothing.
    ''' </summary>
    Public Function Get_Ac_Title(ByVal Ac_Title_ID As Long) As Ac_Title
        For i As Integer = 0 To Me.Ac_Titles.Count - 1
            If Me.Ac_Titles(i).ID = Ac_Title_ID Then
                Return Me.Ac_Titles(i)
            End If
        Next
        Return New Ac_Title(CType(Ac_Title_ID, Ac_Title.Title_No)) With {.Ac_Book = Me}
    End Function

#Region "Public Report"

    ''' <summary>
    ''' Returns the active parts book (零部件帐) of the Bu with the highest Ac_Book_ID, or Nothing when
    ''' none exists. If mop is given, the row is read through it instead of through DC.
    ''' </summary>
    Public Shared Function Get_Latest_Active_Part_AcBook(ByVal Bu_ID As Integer, Optional ByVal mop As DataControl.Op = Nothing) As Ac_Book
        Dim dr As DataRow
        Dim SQL As String
        SQL = "Select Top 1 * From Bu_Ac " &
             " Where Active=1 And Bu_ID=" & Bu_ID &
             " And Ac_Type=" & Ac_Book_Type.零部件帐 &
             " Order By Ac_Book_ID Desc "

        ' Reading through the caller's Op keeps the lookup on that Op's connection; without one,
        ' DC.GetRow is used.
        If mop Is Nothing Then
            dr = DC.GetRow(SQL, Nothing)
        Else
            dr = mop.GetRow(SQL)
        End If

        If dr Is Nothing Then
            Return Nothing
        Else
            ' Built with the DataRow constructor, so the Bu is resolved again from the row's
            ' Bu_ID.
            Return New Ac_Book(dr)
        End If
    End Function

    ''' <summary>
    ''' Same as the parts finder, but for the 成品帐 book type.
    ''' </summary>
    Public Shared Function Get_Latest_Active_Pro_AcBook(ByVal Bu_ID As Integer, Optional ByVal mop As DataControl.Op = Nothing) As Ac_Book
        Dim dr As DataRow
        Dim SQL As String
        SQL = "Select Top 1 * From Bu_Ac " &
             " Where Active=1 And Bu_ID=" & Bu_ID &
             " And Ac_Type=" & Ac_Book_Type.成品帐 &
             " Order By Ac_Book_ID Desc "

        If mop Is Nothing Then
            dr = DC.GetRow(SQL, Nothing)
        Else
            dr = mop.GetRow(SQL)
        End If

        If dr Is Nothing Then
            Return Nothing
        Else
            Return New Ac_Book(dr)
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the insert, update and delete triggers on the ledger table of each matching book in
    ''' Bu_Ac. It fills the template strings by replacing #TableName with the ledger table and
    ''' #InvName with the inventory table.
    ''' </summary>
    Public Shared Sub Update_WuJin_Trigger()
        ' Selects books of Ac_Type 1 whose Bu has Is_Wujin=1.
        Dim dt As DataTable = DC.GetTable("select * FROM bu_ac inner join bu on bu_ac.bu_ID=bu.bu_ID and bu.Is_Wujin=1 And ac_Type=1", True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)

            Dim acTableName As String = dr("Ac_Table")
            Dim invName As String = dr("Inv_Table")
            ' Skips a book when either its ledger table or its inventory table does not exist,
            ' because the triggers use both.
            If Not DC.Check_Table_Exist(acTableName) Or Not DC.Check_Table_Exist(invName) Then
                Continue For
            End If

            ' Each trigger is dropped before it is created, because CREATE TRIGGER fails in SQL
            ' Server when a trigger of that name already exists.
            DC.ExecuteNonQuery("Drop Trigger Insert_" & acTableName)

            DC.ExecuteNonQuery(Ac_Part_Wujin_Create_Trigger_Insert.Replace("#TableName", acTableName).Replace("#InvName", invName))

            DC.ExecuteNonQuery("Drop Trigger Update_" & acTableName)

            DC.ExecuteNonQuery(Ac_Part_Wujin_Create_Trigger_Update.Replace("#TableName", acTableName).Replace("#InvName", invName))

            DC.ExecuteNonQuery("Drop Trigger Delete_" & acTableName)

            DC.ExecuteNonQuery(Ac_Part_Wujin_Create_Trigger_Delete.Replace("#TableName", acTableName).Replace("#InvName", invName))

        Next
    End Sub

    ''' <summary>
    ''' Column list for ledger reports. Besides the ledger table it needs the Item, Item_Version,
    ''' Item_Type, Ac_Title, Lot, LotStatus, HR, Account_Sheet and WM_Application tables, plus the
    ''' In_Title, OutIt and Fi_Program_Type aliases. A single quantity column is split into the 入库
    ''' and 出库 columns by Ac_IO.
    ''' </summary>
    Public Function Ac_Part_Field() As String
        Return _
         " Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
         mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目,Item.Item_ID," & _
         mAc_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,Item_Version.Item_Version As 版本,Item.Item_DrawNo As 图号,Item.Item_Material As 材料,Item.Item_Net_Weight As 单件净重,Item.Item_Package_Weight As 单件毛重,Item_Type.Item_Type_Name As 物料类型," & _
         "(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," &
         mAc_Table & ".LotID,Lot.LotNo As 来料批次,Lot.ManuLotNo As 生产批次,In_Title.Ac_Title As 来源入库科目,Lot.Source_Name As 来源," &
         mAc_Table & ".Ac_Entity," &
         mAc_Table & ".Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态, " &
         mAc_Table & ".Ac_RecordNo As 单据号, Fi_Program_Type.FPT_Name As 财务项目, " & _
          "  OutIt.Item + ' ' + OutIt.Item_Name + ' ' + OutIt.Item_Spec2 As 产成品,OutIT.kiscode AS 产成品金蝶编码, " & _
         "(Case When Account_Sheet.OutItem_ID is null Then Null When Account_Sheet.OutItem_ID =0 Then Null Else Account_Sheet.OutItem_ID End) As OutItem_ID, HR.HR_Name As 仓管员," & _
        "" & mAc_Table & ".Ac_Remark As 备注," & mAc_Table & ".SID,Account_Sheet.ASC_ID," & mAc_Table & ".op_date,Item.KisCode," & vbCrLf & _
         "                Isnull(FA_Marked,0) As 审核标记, FA_Description As 审核备注,Account_Sheet.WM_ApplicationID AS 工模申请单号,Account_Sheet.DSP_ID 五金采购单号,WM_Application.ProjectName AS 项目名称,WM_Application.ApplicationContentName AS 申请内容,WM_Application.ApplicationNature AS 所属类型"
    End Function

    ''' <summary>
    ''' Same as Ac_Part_Field but without the In_Title source column, the Fi_Program_Type column and
    ''' the WM_Application columns, so the FROM clause can leave those joins out.
    ''' </summary>
    Public Function Ac_Part_Field_Public() As String
        Return _
         " Ac_ID,Ac_Date As 日期," & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
         mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目,Item.Item_ID," & _
         mAc_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,Item_Version.Item_Version As 版本,Item.Item_DrawNo As 图号,Item.Item_Material As 材料,Item.Item_Net_Weight As 单件净重,Item.Item_Package_Weight As 单件毛重,Item_Type.Item_Type_Name As 物料类型," & _
         "(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," &
         mAc_Table & ".LotID,Lot.LotNo As 来料批次,Lot.ManuLotNo As 生产批次,Lot.Source_Name As 来源," &
         mAc_Table & ".Ac_Entity," &
         mAc_Table & ".Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态, " &
         mAc_Table & ".Ac_RecordNo As 单据号, " & _
          "  OutIt.Item + ' ' + OutIt.Item_Name + ' ' + OutIt.Item_Spec2 As 产成品,OutIT.kiscode AS 产成品金蝶编码, " & _
         "(Case When Account_Sheet.OutItem_ID is null Then Null When Account_Sheet.OutItem_ID =0 Then Null Else Account_Sheet.OutItem_ID End) As OutItem_ID, HR.HR_Name As 仓管员," & _
        "" & mAc_Table & ".Ac_Remark As 备注," & mAc_Table & ".SID,Account_Sheet.ASC_ID," & mAc_Table & ".op_date,Item.KisCode," & vbCrLf & _
         "                Isnull(FA_Marked,0) As 审核标记, FA_Description As 审核备注 "
    End Function

    ''' <summary>
    ''' Column list for the FA review report. It also reads the temporary tables #LotSource2 and
    ''' #SupplierInvoice, so these must be created in the same session before the query runs. Book
    ''' ID, table and name are embedded as constant columns, and single quotes in Name are doubled
    ''' so it stays a valid T-SQL literal.
    ''' </summary>
    Public Function Ac_Part_Field_FA() As String
        Return _
        " FA_IO.FA_IO As 收发存定义,FA_Source.Item_Source As 来源类别," & vbCrLf & _
       "         FAS_Title.FAS_Title As 会计核算科目," & vbCrLf & _
        "        FA_Bu.Bu_Name As 发生车间, " & vbCrLf & _
        "        isnull(FA_Marked,0) As 审核标记," & vbCrLf & _
        "        FA_Description AS 会计审核备注," & vbCrLf & _
        "        Ac_Date As 日期," & vbCrLf & _
        "        Item.Item_ID," & mAc_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Ac_Unit As 单位," & vbCrLf & _
        "        (Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库],Ac_Title.Ac_Title As 科目," & mAc_Table & ".Ac_Entity_Name As 发生方," & _
        "(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库," & mAc_Table & ".LotID,Lot.LotNo As 来料批次," & vbCrLf & _
        "                 LotAcBook.Name As 来源入库账本, In_Title.Ac_Title As 来源入库科目, Lot.Source_Name As 来源发生方,#LotSource2.Ac_Title_ID As In_Title_ID2, " & vbCrLf & _
        "                    #LotSource2.Ac_Title As 来源入库科目2," & vbCrLf & _
        "                 #LotSource2.Ac_Entity As Source_ID2, " & vbCrLf & _
        "                 #LotSource2.Ac_Entity_Name As 来源发生方2,#SupplierInvoice.不含税单价, #SupplierInvoice.不含税金额," & vbCrLf & _
        "                 #SupplierInvoice.含税金额,#SupplierInvoice.发票,#SupplierInvoice.发票登记日期," & mAc_Table & ".Ac_Entity,LotStatus.LotStatus As 状态, " & mAc_Table & ".Ac_RecordNo As 单据号,   OutIt.Item + ' ' + OutIt.Item_Name + ' ' + OutIt.Item_Spec2 As 产成品,OutIT.kiscode AS 产成品金蝶编码, (Case When Account_Sheet.OutItem_ID is null Then Null When Account_Sheet.OutItem_ID =0 Then Null Else Account_Sheet.OutItem_ID End) As OutItem_ID, HR.HR_Name As 仓管员," & mAc_Table & ".Ac_Remark As 备注," & mAc_Table & ".SID,Account_Sheet.ASC_ID," & mAc_Table & ".op_date,Item.KisCode," & vbCrLf & _
        "                " & ID & " As Ac_Book_ID," & vbCrLf & _
        "        " & DC.Str_Y(Ac_Table) & " As Ac_Table," & vbCrLf & _
        "        '" & Replace(Name, "'", "''") & "' As 帐本,Ac_ID," & mAc_Table & ".Ac_IO," & mAc_Table & ".Ac_Title_ID,Item.Item_Spec2 As 规格,Item_Version.Item_Version As 版本," & vbCrLf & _
        "        Item.Item_DrawNo As 图号,Lot.ManuLotNo As 生产批次,In_Title.Ac_Title_ID As In_Title_ID,Lot.LotBu_ID,Lot.Source_ID," & vbCrLf & _
        "                FA_Editor As 审核会计, FA_opTime As 审核日期" & vbCrLf & _
        "                "

    End Function

    ''' <summary>
    ''' Variant with the SA_Des area and the Fi_Standard_Product_Type column. Ac_ID is qualified
    ''' with the ledger table because the extra joins could make a bare Ac_ID ambiguous.
    ''' </summary>
    Public Function Ac_Part_Field_With_SA() As String
        Return _
         "" & mAc_Table & ".Ac_ID As Ac_ID, Ac_Date As 日期," & mAc_Table & ".SA_Des As 区域, " & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
         mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目,Item.Item_ID," & _
         mAc_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,Item_Version.Item_Version As 版本,Item.Item_DrawNo As 图号,Item.Item_Material As 材料,Item.Item_Net_Weight As 单件净重,Item.Item_Package_Weight As 单件毛重,Item_Type.Item_Type_Name As 物料类型," & _
         "(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," &
        "" & mAc_Table & ".LotID,Lot.LotNo As 来料批次,Lot.ManuLotNo As 生产批次,In_Title.Ac_Title As 来源入库科目,Lot.Source_Name As 来源," &
         "" & mAc_Table & ".Ac_Entity," &
         "" & mAc_Table & ".Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态, " &
         "" & mAc_Table & ".Ac_RecordNo As 单据号, Fi_Program_Type.FPT_Name As 财务项目,[Fi_Standard_Product_Type].[TypeName] As 研发项目, " & _
        "OutIt.Item + ' ' + OutIt.Item_Name + ' ' + OutIt.Item_Spec2 As 产成品,OutIT.kiscode AS 产成品金蝶编码, " & _
         "(Case When Account_Sheet.OutItem_ID is null Then Null When Account_Sheet.OutItem_ID =0 Then Null Else Account_Sheet.OutItem_ID End) As OutItem_ID,HR.HR_Name  As 仓管员," & _
        "" & mAc_Table & ".Ac_Remark As 备注," & mAc_Table & ".SID,Account_Sheet.ASC_ID," & mAc_Table & ".op_date,Item.KisCode," & vbCrLf & _
         "                isnull(FA_Marked,0) As 审核标记," & vbCrLf & _
         "                FA_Description AS 会计审核备注 "

    End Function

    ''' <summary>
    ''' Variant that adds the MPI_WC plan columns and PShift. Here the OutIT alias supplies the
    ''' plan's KisCode, so the FROM clause must bind OutIT to the plan item.
    ''' </summary>
    Public Function Ac_Part_Field_With_MP() As String
        Return _
        "" & mAc_Table & ".Ac_ID As Ac_ID, Ac_Date As 日期," & mAc_Table & ".SA_Des As 区域, " & mAc_Table & ".Ac_IO,(Case When " & mAc_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
         mAc_Table & ".Ac_Title_ID,Ac_Title.Ac_Title As 科目,Item.Item_ID," & _
         mAc_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,Item_Version.Item_Version As 版本,Item.Item_DrawNo As 图号,Item.Item_Material As 材料,Item.Item_Net_Weight As 单件净重,Item.Item_Package_Weight As 单件毛重,Item_Type.Item_Type_Name As 物料类型," & _
         "(Case when " & mAc_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & mAc_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Left As 结存,Ac_Unit As 单位," &
        "" & mAc_Table & ".LotID,Lot.LotNo As 来料批次,Lot.ManuLotNo As 生产批次,In_Title.Ac_Title As 来源入库科目,Lot.Source_Name As 来源," &
         "" & mAc_Table & ".Ac_Entity," &
         "" & mAc_Table & ".Ac_Entity_Name As 发生方,LotStatus.LotStatus As 状态, " &
         "" & mAc_Table & ".Ac_RecordNo As 单据号, " &
         "HR.HR_Name  As 仓管员," & mAc_Table & ".Ac_Remark As 备注," &
         "" & mAc_Table & ".SID,Account_Sheet.ASC_ID," & mAc_Table & ".op_date,Item.KisCode,  " &
         " Account_Sheet.MPIWC_ID, MPI_WC.MPI_Date As 计划日期,PShift.Shift_Name As 计划班次, dbo.Get_Item(MPI_WC.Item_ID) As 计划物料,  MPI_WC.Item_ID As 计划Item_ID,OutIT.KisCode As 计划KisCode," & vbCrLf &
         "                MPI_WC.MPI_Quantity As 计划生产数, MPI_WC.MPI_Remark As 计划备注 "

    End Function

    ''' <summary>
    ''' Only acts on books of type 在外仓库帐; for other types nothing changes. It finds the lot's
    ''' incoming row (Ac_IO*Ac_Quantity positive) and moves its account sheet date, ledger date and
    ''' lot date to NewD.
    ''' </summary>
    Public Sub Ac_So_Update_In_Date(ByVal LotID As Long, ByVal NewD As Date)
        If Me.Ac_Type = Ac_Book_Type.在外仓库帐 Then
            Dim mTb As String = Bu.Account_Sheet_Table
            Dim mLotTb As String = Bu.Lot_Table
            Dim dr As DataRow
            dr = DC.GetRow("Select * From " & Ac_Table & " Where LotID=" & LotID & " And Ac_IO*Ac_Quantity> 0 ", Nothing)
            ' A lot with no incoming row in this book is left unchanged.
            If dr Is Nothing Then Exit Sub
            Dim sid As Long = CLng(dr.Item("SID"))
            Dim oas As New t_Account_Sheet(mTb, sid)
            ' A positive ASC_ID marks a combined sheet. All SIDs in Account_Sheet_Combine_SID with
            ' that ASC_ID are joined into a comma list, so every sheet and ledger row in the group
            ' gets the new date.
            If oas.f_ASC_ID > 0 Then
                Dim SQL1 As String = DC.LinkUpString(DC.GetTable("Select * From Account_Sheet_Combine_SID Where Asc_ID=" & oas.f_ASC_ID, True), "SID", ",")
                DC.ExecuteNonQuery("Update " & mTb & " Set [Date]=" & DC.Date_Y(NewD) & " Where SID In (" & SQL1 & ") ")
                DC.ExecuteNonQuery("Update " & Ac_Table & " Set Ac_Date=" & DC.Date_Y(NewD) & " Where SID In (" & SQL1 & ") ")
                DC.ExecuteNonQuery("Update " & mLotTb & " Set LotDate=" & DC.Date_Y(NewD) & " Where LotID=" & LotID)
            Else
                ' Without a combined sheet, only the single incoming SID is updated; the lot date
                ' is set in both branches.
                DC.ExecuteNonQuery("Update " & mTb & " Set [Date]=" & DC.Date_Y(NewD) & " Where SID = " & sid)
                DC.ExecuteNonQuery("Update " & Ac_Table & " Set Ac_Date=" & DC.Date_Y(NewD) & " Where SID = " & sid)
                DC.ExecuteNonQuery("Update " & mLotTb & " Set LotDate=" & DC.Date_Y(NewD) & " Where LotID=" & LotID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column list for hardware ledger reports with price, tax, amount and an 异常 bit that is 1 when
    ''' AcR_ID=1. Every table it names is joined by Ac_Part_Wujin_From_Sql.
    ''' </summary>
    Public Function Ac_Part_Wujin_Field() As String
        Return _
    " Ac_ID,Ac_Date As 日期," & Ac_Table & ".Ac_IO,(Case When " & Ac_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
    Ac_Table & ".Ac_Title_ID, Ac_Title.Ac_Title As 科目,Item.Item_ID," & _
        "" & mAc_Table & ".IV_ID,Item_Type.Item_Type_Name As 类别,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,Item_Version.Item_Version As 版本,Item.Item_DrawNo As 图号,Item.Item_Material As 材料,Item.Item_Net_Weight As 单件净重,Item.Item_Package_Weight As 单件毛重,Item_Type.Item_Type_Name As 物料类型," & _
         "(Case when " & Ac_Table & ".Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when " & Ac_Table & ".Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_PriceNoTax As 不含税单价,Ac_Price As 含税单价,TaxRate As 税率," & _
         "convert(bit,Case When AcR_ID=1 Then 1 Else 0 End) As 异常," & _
         "  Ac_ValueNoTaX As 不含税金额, Ac_Value As 金额,Ac_Left As 结存,Ac_Unit As 单位,Lot.LotID, AcLotNo As 批次," & _
         "" & Ac_Table & ".Ac_Entity," & _
         Ac_Table & ".Ac_Entity_Name As 发生方, LotStatus.LotStatus As 状态, Ac_RecordNo As 单据号,HR.HR_Name As 经手人,dbo.Get_Warehouse_Person(" & mAc_Table & ".SID) As 仓管员,Ac_Remark As 备注," & _
            "" & mAc_Table & ".SID,Item.KisCode,Account_Sheet.WM_ApplicationID AS 工模申请单号,Account_Sheet.DSP_ID 五金采购单号,WM_Application.ProjectName AS 项目名称,WM_Application.ApplicationContentName AS 申请内容,WM_Application.ApplicationNature AS 所属类型"
    End Function

    ''' <summary>
    ''' FROM clause for Ac_Part_Wujin_Field. The inner joins drop ledger rows that have no matching
    ''' Item, Item_Type, Item_Version, Ac_Title or Lot. The left joins keep rows that have no
    ''' status, handler, sheet or application.
    ''' </summary>
    Public Function Ac_Part_Wujin_From_Sql() As String
        Dim sqlF As String =
            " From " & Ac_Table &
            "  Inner Join Item On Item.Item_ID=" & Ac_Table & ".Item_ID " &
            " Inner Join Item_Type On Item_Type.Item_Type_ID=Item.Item_Type_ID " &
            " Inner Join Item_Version On Item_Version.IV_ID=" & Ac_Table & ".IV_ID " &
            " Inner Join Ac_Title On Ac_Title.Ac_Title_ID=" & Ac_Table & ".Ac_Title_ID " &
            " Inner Join Lot On Lot.LotID=" & Ac_Table & ".LotID " &
            " Left Join LotStatus On " & Ac_Table & ".Status_ID=LotStatus.LotStatus_ID " &
            " Left Join HR On " & Ac_Table & ".Doer=HR.HR_ID " &
            " Left Join account_sheet On " & Ac_Table & ".SID=account_sheet.SID " &
            " Left Join WM_Application On WM_Application.ApplicationNo=account_sheet.WM_ApplicationID "


        Return sqlF
    End Function

    ''' <summary>
    ''' Item columns for the table or alias T. The version comes from DBO.Get_Item_Version, so no
    ''' Item_Version join is needed.
    ''' </summary>
    Public Shared Function Ac_Item_Field(ByVal T As String) As String
        Return " Item.Item_ID," & T & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,DBO.Get_Item_Version(" & T & ".IV_ID) As 版本 "
    End Function

    ''' <summary>
    ''' Product columns for the given table; the caller's FROM clause must join Product and
    ''' PS_Version.
    ''' </summary>
    Public Shared Function Ac_Pro_Field(ByVal Table As String) As String
        Return Table & ".PS_ID," & Table & ".Product_ID," & Table & ".Item_ID," & Table & ".IV_ID,Product.Abb As 产品通称,Product.Product_Chinese_Name As 名称, Product.Product_PartNo As 客户零件号,PS_Version.PS_Version As 版本 "
    End Function

#End Region

End Class
