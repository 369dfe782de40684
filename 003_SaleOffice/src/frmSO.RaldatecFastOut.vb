' Builds a day-by-day stock movement sheet for one customer, program or customer base, and shows
' it in the fgFastOut grid. Sub_FastOut_Ex reads the selection combos and date pickers into
' form-level fields. It then composes SQL text for the set of PS_IDs in scope and runs several
' aggregate queries over the book's account table: opening balance, daily in, daily out and each
' day's last recorded balance. These are merged row by row into one DataTable that has three
' columns per day. The table is bound to the grid, and a second fixed header row is built whose
' identical adjacent texts merge into day headings.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports DataControl

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    Private Sub Sub_FastOut_Ex()
        ' The whole routine runs only when customer, program and title all hold numeric
        ' selections; otherwise the grid is left untouched.
        If IsNumeric(cboOutCF.SelectedValue) AndAlso IsNumeric(cboOutProgram.SelectedValue) AndAlso IsNumeric(cboOutTitle.SelectedValue) Then
            OutCF_ID = CInt(cboOutCF.SelectedValue)
            OutCF_Name = cboOutCF.Text

            OutProgram_ID = CInt(cboOutProgram.SelectedValue)
            OutAc_Title = CInt(cboOutTitle.SelectedValue)

            ' OutCF_Base_ID is reset to 0 before the base combo is read, so a run without a base
            ' selection is never filtered by a previous one.
            OutCF_Base_ID = 0
            Out_SD = dtpOutSD.Value.Date
            Out_ED = dtpOutED.Value.Date

            ' Only these two titles set OutStatus; for any other title, OutStatus keeps whatever
            ' value it held before this call.
            If OutAc_Title = ERP.Ac_Title.Title_No.Title_802_Customer_Take Then
                OutStatus = LotStatus.良品在库
            End If
            If OutAc_Title = ERP.Ac_Title.Title_No.Title_811_Customer_Backup Then
                OutStatus = LotStatus.不良在库
            End If

            Dim bExist As Boolean = False
            ' bExist is True only when a base is selected and CF_Base_Program has at least one row
            ' for that CFB_ID. A base with no programs falls back to the customer-wide queries
            ' below.
            If IsNumeric(cboFastOut_CF_Base.SelectedValue) Then
                OutCF_Base_ID = CInt(cboFastOut_CF_Base.SelectedValue)

                Dim cfb As New t_CF_Base(OutCF_Base_ID)
                Dim cfbp As New t_CF_Base_Program
                bExist = cfbp.Exist("CFB_ID", OutCF_Base_ID)
            End If
            Dim tDate_Start As Date = dtpOutSD.Value.Date
            Dim tDate_End As Date = dtpOutED.Value.Date

            Dim tDate_Start_M1 As Date = DateAdd(DateInterval.Day, -1, tDate_Start)
            ' Header of the opening-balance column: for a start day D it reads 结存 followed by the
            ' short date of D-1, the balance carried into the period.
            Dim sFirstHeader As String = "结存" & tDate_Start_M1.ToShortDateString()
            '定义起始数据
            '库存数据
            Dim sum_Inv_Temp As String
            ' Table names come from iBook and iBu and are spliced directly into the SQL text.
            Dim sInventory_Table As String = iBook.Inv_Table

            ' The PS_ID sets use a three-way scope, and the same branching recurs in the later
            ' queries. If a program is chosen, it wins even when a base is also selected.
            ' Otherwise, with no usable base, lots are matched by Des_ID against the customer.
            ' With a base that has programs, the match goes through CF_Base_Program.
            If OutProgram_ID > 0 Then
                ' Program scope filters only by status and program, with no lot destination check,
                ' so inventory held for any customer counts.
                sum_Inv_Temp = "Select Distinct Inv.PS_ID,Pm_PD.No From " & sInventory_Table & " As Inv  Inner Join Product On Inv.Product_ID=Product.Product_ID  Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID  Where Inv.Status_ID=" & CInt(OutStatus) & " And Pm_PD.Program_ID=" & OutProgram_ID
            Else
                If OutCF_Base_ID = 0 OrElse bExist = False Then
                    sum_Inv_Temp = "Select Distinct Inv.PS_ID,Pm_PD.No From " & sInventory_Table & " As Inv " _
                                        & " Inner Join " & iBu.Lot_Table & " As L On Inv.LotID=L.LotID " _
                                        & " Inner Join Product On Inv.Product_ID=Product.Product_ID " _
                                        & " Left Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " _
                                        & " Left Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " _
                                        & " Where Inv.Status_ID=" & CInt(OutStatus) & " And L.Des_ID=" & OutCF_ID
                Else
                    sum_Inv_Temp = "Select Distinct Inv.PS_ID,Pm_PD.No From " & sInventory_Table & " As Inv " _
                    & " Inner Join Product On Inv.Product_ID=Product.Product_ID " _
                    & " Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " _
                    & " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " _
                    & " Where Inv.Status_ID=" & CInt(OutStatus) & " And CF_Base_Program.CFB_ID=" & OutCF_Base_ID
                End If


            End If
            '发生数据
            Dim sum_Flow_Temp As String
            If OutProgram_ID > 0 Then
                ' Flow set: PS_IDs with any account entry in the inclusive date range. The dates
                ' are inserted as text, so their format follows the current culture's
                ' Date-to-String conversion.
                sum_Flow_Temp = "Select Distinct Ac.PS_ID,Pm_PD.No From " & iBook.Ac_Table & " As AC " _
                    & " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " _
                    & " Where Pm_PD.Program_ID=" & OutProgram_ID _
                    & " And Ac_Date Between '" & tDate_Start & "' And '" & tDate_End & "' "
            Else
                If OutCF_Base_ID = 0 OrElse bExist = False Then
                    ' Customer scope here matches on the entry's Ac_Entity rather than the lot's
                    ' Des_ID used for inventory.
                    sum_Flow_Temp = "Select Distinct Ac.PS_ID,Pm_PD.No From " & iBook.Ac_Table & " As AC " _
                       & " Left Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " _
                       & " Left Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " _
                       & " Where Ac.Ac_Entity=" & OutCF_ID _
                       & " And Ac_Date Between '" & tDate_Start & "' And '" & tDate_End & "' "
                Else
                    sum_Flow_Temp = "Select Distinct Ac.PS_ID,Pm_PD.No From " & iBook.Ac_Table & " As AC " _
                    & " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " _
                    & " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " _
                    & " Where CF_Base_Program.CFB_ID=" & OutCF_Base_ID _
                    & " And Ac_Date Between '" & tDate_Start & "' And '" & tDate_End & "' "
                End If


            End If

            '所要生产的data
            Dim sum_Pm_Temp As String
            ' Set of current active PS versions for the program, customer or base; the same
            ' three-way scope applies.
            If OutProgram_ID > 0 Then
                sum_Pm_Temp = "Select Product.Current_PS,Pm_PD.No From Pm_PD " _
                    & " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " _
                    & " Inner Join PS_Version On PS_Version.PS_ID=Current_PS " _
                    & " Where Pm_PD.Program_ID=" & OutProgram_ID _
                    & " And PS_Version.Active=1 "
            Else
                If OutCF_Base_ID = 0 OrElse bExist = False Then
                    sum_Pm_Temp = "Select Product.Current_PS,Pm_PD.No From Pm_PD " _
                    & " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " _
                    & " Left Join PS_Version On PS_Version.PS_ID=Current_PS " _
                    & " Left Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " _
                    & " Where Cu_Pm.CF_ID=" & OutCF_ID _
                    & " And PS_Version.Active=1 "
                Else
                    sum_Pm_Temp = "Select Product.Current_PS,Pm_PD.No From Pm_PD " _
                      & " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " _
                      & " Inner Join PS_Version On PS_Version.PS_ID=Current_PS " _
                      & " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " _
                      & " Where CF_Base_Program.CFB_ID=" & OutCF_Base_ID _
                      & " And PS_Version.Active=1 "
                End If


            End If
            '所有的第一个头
            sum_Pm_Temp = "Select Top 0 0 As Current_PS, 0 As No "
            ' The PS set used below is the union of the inventory set, the flow set and
            ' sum_Pm_Temp, which at this point is an empty Top 0 select. Rows therefore come only
            ' from PS_IDs that are in stock or that moved within the period. Union also removes
            ' duplicate PS_ID/No pairs.
            Dim Big_Temp As String
            If OutProgram_ID > 0 Then
                ' Program scope starts from Pm_PD, so each PS row is tied to the chosen program,
                ' and rows are ordered by No.
                Big_Temp = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,PS.PS_ID,Product.Item_ID,PS_Version.IV_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " _
            & " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  " _
            & " From Pm_PD " _
            & " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " _
            & " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " _
            & " Inner Join PS_Version On Product.Product_ID=PS_Version.Product_ID " _
             & " Inner Join (" & sum_Inv_Temp & " Union " & sum_Flow_Temp & " Union " & sum_Pm_Temp & ") As PS On PS.PS_ID=PS_Version.PS_ID " _
                & " Where Pm_PD.Program_ID=" & OutProgram_ID _
                & " Order By PS.No "
            ElseIf OutCF_Base_ID = 0 OrElse bExist = False Then
                ' Customer scope starts from the PS union and reaches the program through
                ' Product.Program_ID, ordering by program and then No.
                Big_Temp = "Select Program.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,PS.PS_ID,Product.Item_ID,PS_Version.IV_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " _
& " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  " _
& " From (" & sum_Inv_Temp & " Union " & sum_Flow_Temp & " Union " & sum_Pm_Temp & ") As PS " _
& " Inner Join PS_Version On PS.PS_ID=PS_Version.PS_ID " _
& " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " _
& " Inner Join Program On Product.Program_ID=Program.Program_ID " _
& " Order By Program.Program_ID,PS.No "
            Else
                ' Base scope orders by the customer's program sequence (Cu_Pm.CF_Pm_No) through
                ' the left joins, then by program and No.
                Big_Temp = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,PS.PS_ID,Product.Item_ID,PS_Version.IV_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " _
              & " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  " _
              & " From Pm_PD " _
              & " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " _
              & " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " _
              & " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " _
              & " Inner Join PS_Version On Product.Product_ID=PS_Version.Product_ID " _
              & " Inner Join (" & sum_Inv_Temp & " Union " & sum_Flow_Temp & " Union " & sum_Pm_Temp & ") As PS On PS.PS_ID=PS_Version.PS_ID " _
              & " Left Join CF_Base On CF_Base_Program.CFB_ID=CF_Base.CFB_ID " _
              & " Left Join Cu_Pm On Pm_PD.Program_ID=Cu_Pm.Program_ID And Cu_Pm.CF_ID=CF_Base.CF_ID " _
              & " Where CF_Base_Program.CFB_ID=" & OutCF_Base_ID _
              & " Order By Cu_Pm.CF_Pm_No,Pm_PD.Program_ID,PS.No "
            End If


            '开始整理数据库表 ，创建第一个空表
            Dim dt As DataTable = DC.GetTable(Big_Temp, True)
            ' The opening column is added right after the query columns, so its index marks the
            ' end of the descriptive block used later for freezing and locking.
            DC.Build_DataTable_Add_Column(dt, sFirstHeader, "System.Int32", Nothing)


            ' DateDiff counts days between the dates, and the loop includes both ends. For
            ' example, start day 1 and end day 3 give i = 0..2, so 3 days and 9 columns. If the
            ' end is earlier than the start, the count is negative and no day columns are added.
            For i As Integer = 0 To CInt(DateDiff(DateInterval.Day, tDate_Start, tDate_End))
                Dim tDate As Date = DateAdd(DateInterval.Day, i, tDate_Start)
                Dim SheetName As String = tDate.ToShortDateString()
                DC.Build_DataTable_Add_Column(dt, "入库" & SheetName, "System.Int32", Nothing)
                DC.Build_DataTable_Add_Column(dt, "出库" & SheetName, "System.Int32", Nothing)
                DC.Build_DataTable_Add_Column(dt, "结存" & SheetName, "System.Int32", Nothing)
            Next

            ' The two totals always come last, after all the day columns.
            DC.Build_DataTable_Add_Column(dt, "入库合计", "System.Int32", Nothing)
            DC.Build_DataTable_Add_Column(dt, "出库合计", "System.Int32", Nothing)

            'inv0
            Dim dtInv0 As DataTable = DC.GetTable("Select PS.PS_ID, Sum(Ac_IO*Ac_Quantity) As Inv0 From " & iBook.Ac_Table & " As Ac " _
                & " Inner Join (" & sum_Inv_Temp & " Union " & sum_Flow_Temp & " Union " & sum_Pm_Temp & ") As PS On Ps.PS_ID=Ac.PS_ID " _
                & " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " _
                & " Where Ac_Date<'" & tDate_Start & "' And Status_ID=" & CInt(OutStatus) & " And LotX.Des_ID=" & OutCF_ID _
                & " Group By PS.PS_ID ", True)


            '每天所生产的

            Dim dtInQ As DataTable = DC.GetTable("Select Ac.PS_ID, Ac_Date, " _
                                                                & " Sum(Case When Ac.Ac_Title_ID In (800,801,804,807,808,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As InQ " _
                                                                & " From " & iBook.Ac_Table & " As Ac " _
                                                                & " Inner Join (" & sum_Flow_Temp & ") As PS On Ac.PS_ID=PS.PS_ID " _
                                                                & " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID" _
                                                                & " Where Ac.Ac_Date Between '" & tDate_Start & "' And '" & tDate_End & "' And Ac.Status_ID=" & CInt(OutStatus) & " And LotX.Des_ID=" & OutCF_ID _
                                                                & " Group By Ac.PS_ID, Ac.Ac_Date ", True)
            '每天出货的数目
            Dim sSale_Out As String
            ' Only a base ID of 0 skips the extra filter. A selected base with no programs still
            ' restricts out entries by Ast.Sub_Entity_ID.
            If OutCF_Base_ID = 0 Then
                ' Out quantity sums the unsigned Ac_Quantity for the selected title and is keyed
                ' by Sale_Value's Program_ID. An entry with no Sale_Value row is keyed under
                ' Program_ID 0.
                sSale_Out = "Select Isnull(Sale_Value.Program_ID,0) As Program_ID, Ac.PS_ID, Ac_Date, " _
                                                                & " Sum(Ac_Quantity) As OutQ " _
                                                                & " From " & iBook.Ac_Table & " As Ac " _
                                                                & " Inner Join (" & sum_Flow_Temp & ") As PS On Ac.PS_ID=PS.PS_ID " _
                                                                & " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " _
                                                                  & " Left join Sale_Value on Sale_Value.Ac_Book_ID =" & iBook.ID & " and Sale_Value.Ac_ID=ac.ac_id" _
                                                                & " Where Ac.Ac_Date Between '" & tDate_Start & "' And '" & tDate_End & "' And Ac.Ac_Title_ID =  " & OutAc_Title _
                                                                     & " And Ac.Status_ID=" & CInt(OutStatus) & " And LotX.Des_ID=" & OutCF_ID _
                                                                & " Group By Sale_Value.Program_ID, Ac.PS_ID, Ac.Ac_Date "
            Else
                ' Same as above, but joins the account sheet so only sheets whose Sub_Entity_ID is
                ' the base are counted.
                sSale_Out = "Select Isnull(Sale_Value.Program_ID,0) As Program_ID, Ac.PS_ID, Ac_Date, " _
                                                                       & " Sum(Ac_Quantity) As OutQ " _
                                                                       & " From " & iBook.Ac_Table & " As Ac " _
                                                                       & " Inner Join " & iBook.Bu.Account_Sheet_Table _
                                                                      & " As Ast On Ast.SID=Ac.SID " _
                                                                       & " Inner Join (" & sum_Flow_Temp & ") As PS On Ac.PS_ID=PS.PS_ID " _
                                                                       & " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " _
                                                                       & " Left join Sale_Value on Sale_Value.Ac_Book_ID =" & iBook.ID & " and Sale_Value.Ac_ID=ac.ac_id " _
                                                                       & " Where Ac.Ac_Date Between '" & tDate_Start & "' And '" & tDate_End & "' And Ac.Ac_Title_ID =  " & OutAc_Title _
                                                                            & " And Ac.Status_ID=" & CInt(OutStatus) & " And LotX.Des_ID=" & OutCF_ID _
                                                                       & " And Ast.Sub_Entity_ID=" & OutCF_Base_ID _
                                                                       & " Group By Sale_Value.Program_ID, Ac.PS_ID, Ac.Ac_Date "
            End If
            ' Each of these tables is looked up per grid row and day in the loop below, rather
            ' than joined in SQL.
            Dim dtOutQ As DataTable = DC.GetTable(sSale_Out, True)


            ' For each PS_ID and day in range, takes the highest Ac_ID, which is the entry whose
            ' Ac_Left is read as that day's closing balance.
            Dim tmpIO1 As String = "Select Max(Ac_ID) As LastAc_ID, Ac.PS_ID, Ac_Date " _
                                                                & " From " & iBook.Ac_Table & " As Ac" _
                                                                & " Inner Join (" & sum_Flow_Temp & ") As PS On Ac.PS_ID=PS.PS_ID " _
                                                                & " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID" _
                                                                & " Where Ac.Ac_Date Between '" & tDate_Start & "' And '" & tDate_End & "' And Ac.Status_ID=" & CInt(OutStatus) & " And LotX.Des_ID=" & OutCF_ID _
                                                                & " Group By Ac.PS_ID, Ac_Date "
            '每天的结存
            Dim dtIO_LS As DataTable = DC.GetTable("Select Ac2.PS_ID, Ac2.Ac_Date, Ac2.Ac_Left" _
                                                                & " From " & iBook.Ac_Table & " As Ac2 " _
                                                                & " Inner Join (" & tmpIO1 & ") As IOX On IOX.LastAc_ID=Ac2.Ac_ID ", True)
            ' Fills the opening column for every row. A PS_ID with no earlier entries gets 0.
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim PS_ID As Integer = CInt(dt.Rows(i)("PS_ID"))
                dt.Rows(i)(sFirstHeader) = DC.Isnull(DC.Find_In_Table(dtInv0, "PS_ID", CLng(PS_ID), "Inv0"), 0)
            Next

            ' Main fill loop. For each grid row and each day, it looks up in, out and closing
            ' values by key in the pre-fetched tables.
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim PS_ID As Integer = CInt(dt.Rows(i)("PS_ID"))
                ' Program_ID may be null, for example from a left-joined program, and is then
                ' treated as 0 for the out lookup.
                Dim Program_ID As Integer = CInt(DC.Isnull(dt.Rows(i)("Program_ID"), 0))
                For j As Integer = 0 To CInt(DateDiff(DateInterval.Day, tDate_Start, tDate_End))
                    Dim tDate As Date = DateAdd(DateInterval.Day, j, tDate_Start)
                    Dim SheetName As String = tDate.ToShortDateString()
                    Dim InQ As Integer = CInt(DC.Isnull(DC.Find_In_Table(dtInQ, "PS_ID,Ac_Date", New Object() {PS_ID, tDate}, "InQ"), 0))
                    ' The out lookup also keys on the row's Program_ID. Outs booked under a
                    ' Sale_Value program only land on the grid row of that program, and unassigned
                    ' outs (Program_ID 0) only land on rows whose Program_ID is 0.
                    Dim OutQ As Integer = CInt(DC.Isnull(DC.Find_In_Table(dtOutQ, "Program_ID,PS_ID,Ac_Date", New Object() {Program_ID, PS_ID, tDate}, "OutQ"), 0))
                    ' Zero quantities are not written, so those cells stay DBNull and show empty
                    ' rather than 0.
                    If InQ <> 0 Then
                        dt.Rows(i)("入库" & SheetName) = InQ
                    End If
                    If OutQ <> 0 Then
                        dt.Rows(i)("出库" & SheetName) = OutQ
                    End If

                    ' When the PS had entries that day, the last entry's Ac_Left is used directly.
                    ' Otherwise Get_Ac_Left is given the opening and closing tables to supply the
                    ' value for a day with no activity.
                    Dim Ac_Left As Object = DC.Find_In_Table(dtIO_LS, "PS_ID,Ac_Date", New Object() {PS_ID, tDate}, "Ac_Left")
                    If IsDBNull(Ac_Left) = False Then
                        dt.Rows(i)("结存" & SheetName) = Ac_Left
                    Else
                        dt.Rows(i)("结存" & SheetName) = Get_Ac_Left(dtInv0, dtIO_LS, PS_ID, tDate)
                    End If
                Next
                ' Totals are computed over the whole fetched range for the PS_ID; the out total
                ' uses the same Program_ID key as the daily cells.
                dt.Rows(i)("入库合计") = DC.Find_In_Table_Compute(dtInQ, "PS_ID", New Object() {PS_ID}, "Sum(InQ)")
                dt.Rows(i)("出库合计") = DC.Find_In_Table_Compute(dtOutQ, "Program_ID,PS_ID", New Object() {Program_ID, PS_ID}, "Sum(OutQ)")
            Next

            ' Clears merges left from an earlier run before rebinding.
            fgFastOut.MergedRanges.Clear()
            fgFastOut.DataSource = dt

            ' 设置行头的行号
            Dim i0 As Integer
            ' Writes a 1-based sequence number into column 0 of each non-fixed row.
            For i0 = fgFastOut.Rows.Fixed To fgFastOut.Rows.Count - 1
                fgFastOut(i0, 0) = i0 - fgFastOut.Rows.Fixed + 1
            Next


            ' Shared pixel width for every in/out/balance day column.
            Dim iw As Integer = 50

            ' Row-0 header texts, one entry per data column in column order: the 11 query columns,
            ' the opening column, three per day, and the two totals. For 3 days that is 11 + 1 + 9
            ' + 2 = 23 entries.
            Dim MergM1_F As List(Of String) = New List(Of String)
            MergM1_F.AddRange(New String() {"Program_ID", "项目", "No", "Product_ID", "PS_ID", "Item_ID", "IV_ID", "产品通称", "名称", "客户零件号", "版本"})
            MergM1_F.Add(sFirstHeader)
            ' Every column up to and including the opening balance is read-only.
            For i As Integer = 0 To fgFastOut.Cols(sFirstHeader).Index
                fgFastOut.Cols(i).AllowEditing = False
            Next
            For i As Integer = 0 To CInt(DateDiff(DateInterval.Day, tDate_Start, tDate_End))
                Dim tDate As Date = DateAdd(DateInterval.Day, i, tDate_Start)
                Dim SheetName As String = tDate.ToShortDateString()
                ' Added three times so the in, out and balance cells of one day carry identical
                ' header text and merge into one heading.
                Dim SheetHeader As String = tDate.ToShortDateString() & "(" & DC.Get_WeekDay_Chinese_BriefName(tDate) & ")"
                MergM1_F.Add(SheetHeader)
                MergM1_F.Add(SheetHeader)
                MergM1_F.Add(SheetHeader)

                fgFastOut.Cols("入库" & SheetName).Caption = "入库"
                fgFastOut.Cols("入库" & SheetName).Width = iw
                fgFastOut.Cols("入库" & SheetName).Style = fgFastOut.Styles("In")
                fgFastOut.Cols("入库" & SheetName).AllowEditing = False

                ' Each day column carries its date in UserData, so its day is known without
                ' parsing the caption text.
                fgFastOut.Cols("入库" & SheetName).UserData = tDate

                fgFastOut.Cols("出库" & SheetName).Caption = "出库"
                fgFastOut.Cols("出库" & SheetName).Width = iw
                fgFastOut.Cols("出库" & SheetName).Style = fgFastOut.Styles("Out")
                ' Out columns are the only editable cells in the grid.
                fgFastOut.Cols("出库" & SheetName).AllowEditing = True
                fgFastOut.Cols("出库" & SheetName).UserData = tDate

                fgFastOut.Cols("结存" & SheetName).Caption = "结存"
                fgFastOut.Cols("结存" & SheetName).Width = iw
                fgFastOut.Cols("结存" & SheetName).Style = fgFastOut.Styles("Left")
                fgFastOut.Cols("结存" & SheetName).AllowEditing = False
                fgFastOut.Cols("结存" & SheetName).UserData = tDate
            Next
            MergM1_F.AddRange(New String() {"入库合计", "出库合计"})
            fgFastOut.Cols("入库合计").Style = fgFastOut.Styles("In")
            fgFastOut.Cols("出库合计").Style = fgFastOut.Styles("Out")
            fgFastOut.Cols("入库合计").AllowEditing = False
            fgFastOut.Cols("出库合计").AllowEditing = False
            ' Adds a second fixed row for the merged group headers above the per-column captions.
            fgFastOut.Rows.Fixed = 2
            fgFastOut.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free


            ' Moves the existing caption row to position 1, leaving row 0 free for the group texts
            ' from MergM1_F.
            fgFastOut.Rows(0).Move(1)
            ' Row 0 is typed as String so header texts are not coerced to the Int32 type of the
            ' day columns.
            fgFastOut.Rows(0).DataType = System.Type.GetType("System.String")
            fgFastOut.Rows(0).TextAlignFixed = TextAlignEnum.CenterCenter
            fgFastOut.Rows(0).TextAlign = TextAlignEnum.CenterCenter

            fgFastOut.Rows(1).TextAlign = TextAlignEnum.CenterCenter
            ' Grid column 0 is the row-number column, so data column i takes list entry i-1.
            For i As Integer = 1 To fgFastOut.Cols.Count - 1
                fgFastOut(0, i) = MergM1_F(i - 1)
            Next


            ' Free merging on fixed cells joins adjacent equal texts. Day headings span their
            ' three columns, and descriptive columns whose row-0 text equals their row-1 caption
            ' merge vertically.
            fgFastOut.Rows(0).AllowMerging = True
            For i As Integer = 0 To fgFastOut.Cols.Count - 1
                fgFastOut.Cols(i).AllowMerging = True
            Next
            fgFastOut.AllowMerging = AllowMergingEnum.Custom
            C1_Common.CCommon.MergeCol(fgFastOut, 2, "项目")

            ' With a single program selected, every row shares one program, and the 项目 column goes
            ' through cfg_Hide_Columns.
            If OutProgram_ID > 0 Then
                C1_Common.CCommon.cfg_Hide_Columns(fgFastOut, "项目", False)
            End If
            C1_Common.CCommon.cfg_Set_Width(fgFastOut, "项目", 40)
            C1_Common.CCommon.cfg_Set_Width(fgFastOut, "产品通称", 150)
            C1_Common.CCommon.cfg_Set_Width(fgFastOut, "No", 40)

            C1_Common.CCommon.cfg_Set_Width(fgFastOut, sFirstHeader, 70)

            C1_Common.CCommon.cfg_Hide_Columns(fgFastOut, "Program_ID,Product_ID,Item_ID,IV_ID", False)


            C1_Common.CCommon.cfg_AutoSize_Columns(fgFastOut, "PS_ID,版本,客户零件号", 0)
            ' Freezing at the opening column's index keeps the descriptive block in view while
            ' scrolling through the day columns.
            fgFastOut.Cols.Frozen = fgFastOut.Cols(sFirstHeader).Index

            ' 设置交叉灰白色背景
            For i As Integer = fgFastOut.Rows.Fixed To fgFastOut.Rows.Count - 1 Step 2

                fgFastOut.SetCellStyle(i, fgFastOut.Cols("NO").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(i, fgFastOut.Cols("PS_ID").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(i, fgFastOut.Cols("产品通称").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(i, fgFastOut.Cols("客户零件号").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(i, fgFastOut.Cols("名称").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(i, fgFastOut.Cols("版本").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(i, fgFastOut.Cols(sFirstHeader).Index, fgFastOut.Styles("Alternate"))
            Next i


            Set_Cell_Product_Image(fgFastOut)
            Set_UserStyle(fgFastOut, "PS_ID,产品通称,名称,客户零件号,版本")

        End If

    End Sub
End Class
