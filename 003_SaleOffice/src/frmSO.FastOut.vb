Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports DataControl.clsDataGrid
Imports C1_Common.CCommon
Imports ERP
Partial Public Class frmSO
    Inherits Form

    ''' <summary>
    ''' Rebuilds fgFastOut as a per-product daily ledger for one customer and one stock status. The
    ''' product rows come from a union of stock and range-movement queries, each day gets in, out
    ''' and closing columns, and two totals end each row. Every figure goes into a DataTable first,
    ''' and the grid is bound and laid out only at the end, so an exception in any query leaves the
    ''' grid showing its previous contents.
    ''' </summary>
    Private Sub Sub_FastOut()

        ' Nothing is rebuilt unless customer, program and title all hold numeric values.
        If IsNumeric(cboOutCF.SelectedValue) AndAlso IsNumeric(cboOutProgram.SelectedValue) AndAlso IsNumeric(cboOutTitle.SelectedValue) Then
            ' The selection is copied into form-level fields, and the queries below read OutCF_ID,
            ' OutProgram_ID, OutAc_Title and OutStatus from these fields rather than from the
            ' combos.
            OutCF_ID = cboOutCF.SelectedValue
            OutCF_Name = cboOutCF.Text
            OutProgram_ID = cboOutProgram.SelectedValue
            OutAc_Title = cboOutTitle.SelectedValue
            ' This is reset on every run, so clearing the base combo falls back to customer-level
            ' queries.
            OutCF_Base_ID = 0
            ' Out_SD and Out_ED keep the range on the form. The queries use SD and ED, which are
            ' read again from the same pickers, so both pairs hold the same dates.
            Out_SD = dtpOutSD.Value.Date
            Out_ED = dtpOutED.Value.Date

            ' Only titles 802 and 811 set OutStatus. Any other title keeps whatever value
            ' OutStatus already had.
            If OutAc_Title = ERP.Ac_Title.Title_No.Title_802_Customer_Take Then OutStatus = LotStatus.良品在库
            If OutAc_Title = ERP.Ac_Title.Title_No.Title_811_Customer_Backup Then OutStatus = LotStatus.不良在库

            ' Stays False unless a base is chosen and CF_Base_Program has at least one row with
            ' that CFB_ID. Only then do the base-level product queries replace the customer-level
            ' ones.
            Dim blnIs_CF_Base As Boolean = False
            If IsNumeric(cboFastOut_CF_Base.SelectedValue) Then
                ' OutCF_Base_ID is set even when the base has no programs. The out-quantity query
                ' below tests only OutCF_Base_ID, so it filters by that base's sheets while the
                ' product list still uses customer-level queries.
                OutCF_Base_ID = cboFastOut_CF_Base.SelectedValue

                Dim tCF_Base As New t_CF_Base(OutCF_Base_ID)
                Dim tCFBP As New t_CF_Base_Program
                blnIs_CF_Base = tCFBP.Exist("CFB_ID", OutCF_Base_ID)

            End If

            Dim SD As DateTime = dtpOutSD.Value.Date
            Dim ED As DateTime = dtpOutED.Value.Date
            ' DateAdd moves back one calendar day across month and year ends. For example, a range
            ' starting on 1 March names its opening column after the last day of February.
            Dim pre_Day As DateTime = DateAdd(DateInterval.Day, -1, SD)
            ' The opening column is named after the day before the start. A range starting on the
            ' 5th shows its opening stock as the balance of the 4th.
            Dim Col_Left_0 As String = "结存" & pre_Day.ToShortDateString
            Dim FastOutSQL As String, FastOutPS1 As String
            Dim FastOutPS2 As String, FastOutPS3 As String
            ' tLot is the book's stock table. FastOutPS1 reads current stock from it, while
            ' FastOutPS2 reads postings from the book's account table.
            Dim tLot As String = iBook.Inv_Table
            ' Every query group below makes the same three-way scope choice, so the stock list,
            ' the movement list and the row query agree. Each FastOutPS query returns the pair
            ' PS_ID and No, which lets them be combined by Union. FastOutPS1 keeps only stock
            ' lines whose Status_ID equals OutStatus.
            If OutProgram_ID > 0 Then
                FastOutPS1 = "Select Distinct Inv.PS_ID,Pm_PD.No" + _
                           " From " & tLot & " As Inv " + _
                           " Inner Join Product On Inv.Product_ID=Product.Product_ID " + _
                           " Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " + _
                           " Where Inv.Status_ID=" & OutStatus & _
                           " And Pm_PD.Program_ID=" & OutProgram_ID

            Else

                ' Base queries are used only when a base is chosen and has programs in
                ' CF_Base_Program. Otherwise the customer's programs from CU_PM are used. A
                ' selected program takes precedence over both.
                If OutCF_Base_ID = 0 OrElse blnIs_CF_Base = False Then
                    FastOutPS1 = "Select Distinct Inv.PS_ID,Pm_PD.No" + _
                               " From " & tLot & " As Inv " + _
                               " Inner Join Product On Inv.Product_ID=Product.Product_ID " + _
                               " Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " + _
                               " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " + _
                               " Where Inv.Status_ID=" & OutStatus & _
                               " And Cu_Pm.CF_ID=" & OutCF_ID
                Else
                    FastOutPS1 = "Select Distinct Inv.PS_ID,Pm_PD.No" + _
                               " From " & tLot & " As Inv " + _
                               " Inner Join Product On Inv.Product_ID=Product.Product_ID " + _
                               " Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " + _
                               " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " + _
                               " Where Inv.Status_ID=" & OutStatus & _
                               " And CF_Base_Program.CFB_ID=" & OutCF_Base_ID
                End If

            End If

            '----取出库流水料号-----------
            If OutProgram_ID > 0 Then
                ' FastOutPS2 lists products with any posting dated from SD to ED inclusive, with
                ' no status, title or customer filter. The dates are inserted as text through VB's
                ' culture-dependent Date-to-String conversion.
                FastOutPS2 = "Select Distinct Ac.PS_ID,Pm_PD.No" + _
                            " From " & iBook.Ac_Table & " As AC " + _
                            " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " + _
                            " Where Pm_PD.Program_ID=" + OutProgram_ID.ToString + _
                            " And Ac_Date Between '" & SD & "' And '" & ED & "' "
            Else
                If OutCF_Base_ID = 0 OrElse blnIs_CF_Base = False Then
                    FastOutPS2 = "Select Distinct Ac.PS_ID,Pm_PD.No" + _
                             " From " & iBook.Ac_Table & " As AC " + _
                             " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " + _
                             " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " + _
                             " Where Cu_Pm.CF_ID=" + OutCF_ID.ToString + _
                             " And Ac_Date Between '" & SD & "' And '" & ED & "' "
                Else
                    FastOutPS2 = "Select Distinct Ac.PS_ID,Pm_PD.No" + _
                             " From " & iBook.Ac_Table & " As AC " + _
                             " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " + _
                             " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " + _
                             " Where CF_Base_Program.CFB_ID=" + OutCF_Base_ID.ToString + _
                             " And Ac_Date Between '" & SD & "' And '" & ED & "' "
                End If

            End If

            '---12.1 把還沒有生產任何數量(沒有入量)的料號帶出來-------------
            If OutProgram_ID > 0 Then
                FastOutPS3 = "Select Product.Current_PS,Pm_PD.No" + _
                                   " From Pm_PD " + _
                                   " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " + _
                                   " Inner Join PS_Version On PS_Version.PS_ID=Current_PS " + _
                                   " Where Pm_PD.Program_ID=" + OutProgram_ID.ToString + _
                                   " And PS_Version.Active=1 "
            Else
                If OutCF_Base_ID = 0 OrElse blnIs_CF_Base = False Then
                    FastOutPS3 = "Select Product.Current_PS,Pm_PD.No" + _
                                   " From Pm_PD " + _
                                   " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " + _
                                   " Inner Join PS_Version On PS_Version.PS_ID=Current_PS " + _
                                   " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " + _
                                   " Where Cu_Pm.CF_ID=" + OutCF_ID.ToString + _
                                   " And PS_Version.Active=1 "
                Else
                    FastOutPS3 = "Select Product.Current_PS,Pm_PD.No" + _
                                   " From Pm_PD " + _
                                   " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " + _
                                   " Inner Join PS_Version On PS_Version.PS_ID=Current_PS " + _
                                   " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " + _
                                   " Where CF_Base_Program.CFB_ID=" + OutCF_Base_ID.ToString + _
                                   " And PS_Version.Active=1 "
                End If

            End If
            ' This replaces every third union member built above with a query that has the same
            ' two columns but returns no rows, so the Union stays valid and the product list comes
            ' only from stock (FastOutPS1) and movement in the range (FastOutPS2).
            FastOutPS3 = "Select Top 0 0 As Current_PS, 0 As No "


            '------產品資料-------------
            If OutProgram_ID > 0 Then
                ' The row query keeps product versions whose PS_ID appears in the union. In this
                ' branch the join uses PS_ID alone, while the other two branches also require
                ' Pm_PD.No to equal the union's No, with Null read as 0 on both sides.
                FastOutSQL = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,PS.PS_ID,Product.Item_ID,PS_Version.IV_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " + _
                         " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  " + _
                         " From Pm_PD " + _
                         " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " + _
                         " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " + _
                         " Inner Join PS_Version On Product.Product_ID=PS_Version.Product_ID " + _
                         " Inner Join (" & FastOutPS1 & " Union " & FastOutPS2 & " Union " + FastOutPS3 + ") As PS On PS.PS_ID=PS_Version.PS_ID " & _
                         " Where Pm_PD.Program_ID=" + OutProgram_ID.ToString + _
                         " Order By PS.No "
            Else
                If OutCF_Base_ID = 0 OrElse blnIs_CF_Base = False Then
                    ' Rows are ordered by the customer's CF_Pm_No, then by program and No, so each
                    ' program's products sit together and the merged 项目 column can span them.
                    FastOutSQL = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,PS.PS_ID,Product.Item_ID,PS_Version.IV_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " + _
                         " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  " + _
                         " From Pm_PD " + _
                         " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " + _
                         " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " + _
                         " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " + _
                         " Inner Join PS_Version On Product.Product_ID=PS_Version.Product_ID " + _
                         " Inner Join (" & FastOutPS1 & " Union " & FastOutPS2 & " Union " + FastOutPS3 + ") As PS On PS.PS_ID=PS_Version.PS_ID And Isnull(PM_PD.No,0)=Isnull(PS.No,0) " & _
                         " Where Cu_Pm.CF_ID=" + OutCF_ID.ToString + _
                         " Order By Cu_Pm.CF_Pm_No,Pm_PD.Program_ID,PS.No "
                Else
                    ' The base query has no customer ordering, so its rows follow Program_ID and
                    ' then No.
                    FastOutSQL = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,PS.PS_ID,Product.Item_ID,PS_Version.IV_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " + _
                         " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  " + _
                         " From Pm_PD " + _
                         " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " + _
                         " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " + _
                         " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " + _
                         " Inner Join PS_Version On Product.Product_ID=PS_Version.Product_ID " + _
                         " Inner Join (" & FastOutPS1 & " Union " & FastOutPS2 & " Union " + FastOutPS3 + ") As PS On PS.PS_ID=PS_Version.PS_ID And Isnull(PM_PD.No,0)=Isnull(PS.No,0)  " + _
                         " Where CF_Base_Program.CFB_ID=" + OutCF_Base_ID.ToString + _
                         " Order By Pm_PD.Program_ID,PS.No "


                End If

            End If
            ' GetTable returns the product columns in SELECT order. The opening column is appended
            ' after them, so it follows 版本 directly, which is the position Combine_Names assumes.
            Dim PS_tb As DataTable = dc.GetTable(FastOutSQL, True)
            dc.Build_DataTable_Add_Column(PS_tb, Col_Left_0, "System.Int32")

            '----------日期欄設定--------------
            For i As Integer = 0 To DateDiff(DateInterval.Day, SD, ED)
                ' For example, SD on the 1st and ED on the 3rd give DateDiff 2, so i runs from 0
                ' to 2 and nine day columns are added, three per day.
                Dim Ac_Date As DateTime = DateAdd(DateInterval.Day, i, SD)
                ' Column names are built from ToShortDateString here and again in the fill and
                ' display loops. All three must produce identical text, or the column lookups by
                ' name fail.
                Dim Ac_Date_Col As String = Ac_Date.ToShortDateString
                ' Each day's columns are added in the order in, out, closing. The display loop
                ' relies on this order when it writes the same date title over each triple.
                dc.Build_DataTable_Add_Column(PS_tb, "入库" & Ac_Date_Col, "System.Int32")
                dc.Build_DataTable_Add_Column(PS_tb, "出库" & Ac_Date_Col, "System.Int32")
                dc.Build_DataTable_Add_Column(PS_tb, "结存" & Ac_Date_Col, "System.Int32")
            Next
            ' The two totals are the last columns, matching the two names appended to
            ' Combine_Names after the display loop.
            dc.Build_DataTable_Add_Column(PS_tb, "入库合计", "System.Int32")
            dc.Build_DataTable_Add_Column(PS_tb, "出库合计", "System.Int32")


            ' sPS covers every union member and feeds only the opening balance. sFastOutPS holds
            ' only products with postings in the range and limits the in, out and closing queries.
            ' Products listed only from stock therefore get an opening balance but find no daily
            ' rows.
            Dim sPS As String, sFastOutPS As String
            Dim LastDayInv As DataTable, IOData As DataTable
            Dim OutTitleDateSQL As String, OutTitleDate As DataTable
            ' Opening stock (LastDayInv) sums Ac_IO times Ac_Quantity over all postings before SD
            ' with OutStatus on lots whose Des_ID is the customer. Daily in quantity (IOData) uses
            ' the same product of fields, but only for a fixed list of titles, grouped by product
            ' and day.
            Dim HappenSQL As String, HappenData As DataTable

            '--產品流水號
            sPS = " Select Distinct PS_ID From (" & _
                 FastOutPS1 & " Union " & FastOutPS2 & " Union " + FastOutPS3 + ") As PSU "

            '--運轉P
            sFastOutPS = " Select Distinct PS_ID From (" & _
                                FastOutPS2 + ") As IOPS "



            '------------取結存數量(第一天前的日結存量)---------
            LastDayInv = dc.GetTable("Select PS.PS_ID, Sum(Ac_IO*Ac_Quantity) As Inv0" & _
                                      " From " & iBook.Ac_Table & " As Ac " & _
                                      " Inner Join (" & sPS & ") As PS On Ps.PS_ID=Ac.PS_ID " & _
                                      " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " & _
                                      " Where Ac_Date<'" & SD & "' And Status_ID=" & OutStatus & " And LotX.Des_ID=" & OutCF_ID & _
                                      " Group By PS.PS_ID ", True)

            '----------取出(入入數量)-------------------
            IOData = dc.GetTable("Select Ac.PS_ID, Ac_Date, " + _
                          " Sum(Case When Ac.Ac_Title_ID In (800,801,804,807,808,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As InQ " + _
                          " From " & iBook.Ac_Table & " As Ac " + _
                          " Inner Join (" + sFastOutPS + ") As PS On Ac.PS_ID=PS.PS_ID " + _
                          " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID" + _
                          " Where Ac.Ac_Date Between '" & SD & "' And '" + ED + "'" + _
                          " And Ac.Ac_Title_ID In (800,801,804,807,808,840,841,843) " + _
                          " And Ac.Status_ID=" & OutStatus & " And LotX.Des_ID=" & OutCF_ID & _
                          " Group By Ac.PS_ID, Ac.Ac_Date ", True)

            '---------取出(出)數量-----------
            If OutCF_Base_ID = 0 Then
                ' Sale_Value is left-joined so outgoing entries without a sale value still count,
                ' grouped under Program_ID 0.
                OutTitleDateSQL = "Select Isnull(Sale_Value.Program_ID,0) As Program_ID, Ac.PS_ID, Ac_Date, " & _
                                " Sum(Ac_Quantity) As OutQ " & _
                                " From " & iBook.Ac_Table & " As Ac " + _
                                " Inner Join (" & sFastOutPS & ") As PS On Ac.PS_ID=PS.PS_ID " + _
                                " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " + _
                                " Left join Sale_Value on Sale_Value.Ac_Book_ID =" & iBook.ID & " and Sale_Value.Ac_ID=ac.ac_id" + _
                                " Where Ac.Ac_Date Between '" & SD & "' And '" + ED & "'" + _
                                " And Ac.Ac_Title_ID =  " & OutAc_Title & _
                                " And Ac.Status_ID=" & OutStatus & _
                                " And LotX.Des_ID=" & OutCF_ID & _
                                " Group By Sale_Value.Program_ID, Ac.PS_ID, Ac.Ac_Date "
            Else

                ' With a base selected, out quantities are also limited to sheets whose
                ' Sub_Entity_ID is that base. In and closing figures are still filtered only by
                ' customer (Des_ID).
                OutTitleDateSQL = "Select Isnull(Sale_Value.Program_ID,0) As Program_ID, Ac.PS_ID, Ac_Date, " & _
                                 " Sum(Ac_Quantity) As OutQ " & _
                                 " From " & iBook.Ac_Table & " As Ac " & _
                                 " Inner Join " & iBook.Bu.Account_Sheet_Table & " As Ast On Ast.SID=Ac.SID " + _
                                 " Inner Join (" & sFastOutPS & ") As PS On Ac.PS_ID=PS.PS_ID " + _
                                 " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " + _
                                 " Left join Sale_Value on Sale_Value.Ac_Book_ID =" & iBook.ID & " and Sale_Value.Ac_ID=ac.ac_id " + _
                                 " Where Ac.Ac_Date Between '" & SD & "' And '" + ED & "'" + _
                                 " And Ac.Ac_Title_ID =  " & OutAc_Title & _
                                 " And Ac.Status_ID=" & OutStatus & _
                                 " And LotX.Des_ID=" & OutCF_ID & _
                                 " And Ast.Sub_Entity_ID=" & OutCF_Base_ID & _
                                 " Group By Sale_Value.Program_ID,Ac.PS_ID, Ac.Ac_Date "


            End If

            ' Out quantities sum Ac_Quantity without Ac_IO, and only for the selected title.
            ' Grouping by Sale_Value.Program_ID keeps postings valued under different programs in
            ' separate rows.
            OutTitleDate = dc.GetTable(OutTitleDateSQL, True)

            '-----------結存-----------------------
            HappenSQL = "Select Max(Ac_ID) As LastAc_ID, Ac.PS_ID, Ac_Date " & _
                        " From " & iBook.Ac_Table & " As Ac" & _
                        " Inner Join (" & sFastOutPS & ") As PS On Ac.PS_ID=PS.PS_ID " + _
                        " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID" + _
                        " Where Ac.Ac_Date Between '" & SD & "' And '" + ED & "'" + _
                        " And Ac.Status_ID=" & OutStatus & _
                        " And LotX.Des_ID=" & OutCF_ID & _
                        " Group By Ac.PS_ID, Ac_Date "
            ' For each product and day, HappenSQL picks the posting with the largest Ac_ID across
            ' all titles, and this join reads that posting's Ac_Left. For example, postings 501
            ' and 507 on the same day return the Ac_Left of 507.
            HappenData = dc.GetTable("Select Ac2.PS_ID, Ac2.Ac_Date, Ac2.Ac_Left" & _
                                    " From " & iBook.Ac_Table & " As Ac2 " & _
                                    " Inner Join (" & HappenSQL & ") As IOX On IOX.LastAc_ID=Ac2.Ac_ID ", True)

            '----------------填入資料-----------------
            For i As Integer = 0 To PS_tb.Rows.Count - 1
                ' PS_tb holds one row per product, program and No, so a PS_ID can appear on more
                ' than one row.
                Dim PS_ID As Integer = PS_tb.Rows(i)("PS_ID")
                '--填入結存 0
                PS_tb.Rows(i)(Col_Left_0) = dc.Isnull(dc.Find_In_Table(LastDayInv, "PS_ID", PS_ID, "Inv0"), 0)
            Next

            ' The second pass fills the day and total columns. Each row uses its own Program_ID,
            ' read as 0 when Null, for the out lookups.
            For i As Integer = 0 To PS_tb.Rows.Count - 1
                Dim PS_ID As Integer = PS_tb.Rows(i)("PS_ID")
                Dim Program_ID As Integer = dc.Isnull(PS_tb.Rows(i)("Program_ID"), 0)

                ' The day loop uses the same bounds and the same date text as the column loop, so
                ' every column name it builds exists in PS_tb.
                For k As Integer = 0 To DateDiff(DateInterval.Day, SD, ED)

                    Dim Ac_Date As DateTime = DateAdd(DateInterval.Day, k, SD)
                    Dim Ac_Date_Col As String = Ac_Date.ToShortDateString

                    ' In quantities are keyed only by product and day, so rows that share a PS_ID
                    ' under different programs show the same in figures. Zero in or out values are
                    ' not written, so those cells stay DBNull and show blank.
                    Dim InQ As Integer = dc.Isnull(dc.Find_In_Table(IOData, "PS_ID,Ac_Date", _
                                                                    New Object() {PS_ID, Ac_Date}, "InQ"), 0)
                    ' The out lookup also matches Program_ID from Sale_Value, which is 0 when no
                    ' sale value row exists. A row only picks up out quantities booked under its
                    ' own Program_ID.
                    Dim OutQ As Integer = dc.Isnull(dc.Find_In_Table(OutTitleDate, "Program_ID,PS_ID,Ac_Date", _
                                                                     New Object() {Program_ID, PS_ID, Ac_Date}, "OutQ"), 0)
                    '--填入入庫
                    If InQ <> 0 Then PS_tb.Rows(i)("入库" & Ac_Date_Col) = InQ
                    '--填入出庫
                    If OutQ <> 0 Then PS_tb.Rows(i)("出库" & Ac_Date_Col) = OutQ

                    '--填入結存
                    Dim HappenAc_Left As Object = dc.Find_In_Table(HappenData, "PS_ID,Ac_Date", _
                                                                   New Object() {PS_ID, Ac_Date}, "Ac_Left")
                    ' On days with no posting for the product, the value comes from Get_Ac_Left,
                    ' which is given the opening balances and the daily last entries.
                    If Not IsDBNull(HappenAc_Left) Then
                        ' A closing cell is written for every day, whether or not the product
                        ' moved, so the balance runs unbroken across the range.
                        PS_tb.Rows(i)("结存" & Ac_Date_Col) = HappenAc_Left
                    Else
                        PS_tb.Rows(i)("结存" & Ac_Date_Col) = Get_Ac_Left(LastDayInv, HappenData, _
                                                                          PS_ID, Ac_Date)
                    End If

                Next

                '入庫、出庫合計欄
                PS_tb.Rows(i)("入库合计") = dc.Find_In_Table_Compute(IOData, "PS_ID", New Object() {PS_ID}, "Sum(InQ)")
                ' 出库合计 sums only the out rows with this row's Program_ID, as the daily out cells
                ' do, while 入库合计 sums every in row for the PS_ID, as the daily in cells do.
                PS_tb.Rows(i)("出库合计") = dc.Find_In_Table_Compute(OutTitleDate, "Program_ID,PS_ID", New Object() {Program_ID, PS_ID}, "Sum(OutQ)")

            Next


            '----INV顯示----
            fgFastOut.MergedRanges.Clear()
            ' Binding rebuilds the grid's columns from PS_tb. The merged ranges were cleared just
            ' before, so no earlier merge carries over onto the new layout.
            fgFastOut.DataSource = PS_tb
            ' At this point the grid has its single bound caption row, so numbering starts at 1 on
            ' the first data row.
            For ir As Integer = fgFastOut.Rows.Fixed To fgFastOut.Rows.Count - 1
                ' Column 0 is the grid's fixed column and is not bound. For example, with one
                ' fixed row, grid row 1 shows 1 and row 2 shows 2.
                fgFastOut(ir, 0) = ir - fgFastOut.Rows.Fixed + 1
            Next

            ' One width in pixels is used for every day column.
            Dim col_Date_Width As Integer = 50
            Dim Combine_Names As New List(Of String)
            ' These names repeat FastOutSQL's select list in order, using its output aliases. Each
            ' is distinct, so adjacent product columns do not merge in the upper title row.
            Combine_Names.AddRange(New String() {"Program_ID", "项目", "No", "Product_ID", "PS_ID", "Item_ID", "IV_ID", "产品通称", "名称", _
                                              "客户零件号", "版本"})
            ' Col_Left_0 is the twelfth entry and lines up with the opening column added right
            ' after the SQL columns.
            Combine_Names.Add(Col_Left_0)


            '-----Display Date Columns--------------------
            For k As Integer = 0 To fgFastOut.Cols(Col_Left_0).Index
                ' Every column up to and including the opening balance is read-only, column 0
                ' included. The day columns set their own editing below.
                fgFastOut.Cols(k).AllowEditing = False
            Next
            For i As Integer = 0 To DateDiff(DateInterval.Day, SD, ED)   '明細  

                Dim Ac_Date As DateTime = DateAdd(DateInterval.Day, i, SD)
                Dim Ac_Date_Col As String = Ac_Date.ToShortDateString
                ' The combined text is the short date followed by the day's weekday name in
                ' parentheses. It becomes the shared upper title over that day's three columns.
                Dim Ac_Date_Combine As String = Ac_Date.ToShortDateString & _
                                                "(" & dc.Get_WeekDay_Chinese_BriefName(Ac_Date) & ")"

                ' The same date text is added three times, so the upper title merges across that
                ' day's in, out and closing columns.
                Combine_Names.Add(Ac_Date_Combine)
                Combine_Names.Add(Ac_Date_Combine)
                Combine_Names.Add(Ac_Date_Combine)
                ' The captions shorten each column name to a single word, so the date appears only
                ' in the upper title row.
                fgFastOut.Cols("入库" & Ac_Date_Col).Caption = "入库"
                fgFastOut.Cols("入库" & Ac_Date_Col).Width = col_Date_Width
                fgFastOut.Cols("入库" & Ac_Date_Col).Style = fgFastOut.Styles("In")
                fgFastOut.Cols("入库" & Ac_Date_Col).AllowEditing = False
                fgFastOut.Cols("入库" & Ac_Date_Col).UserData = Ac_Date

                fgFastOut.Cols("出库" & Ac_Date_Col).Caption = "出库"
                fgFastOut.Cols("出库" & Ac_Date_Col).Width = col_Date_Width
                fgFastOut.Cols("出库" & Ac_Date_Col).Style = fgFastOut.Styles("Out")
                ' Outgoing cells are the only editable ones. Each date column keeps its day in
                ' UserData.
                fgFastOut.Cols("出库" & Ac_Date_Col).AllowEditing = True
                fgFastOut.Cols("出库" & Ac_Date_Col).UserData = Ac_Date

                fgFastOut.Cols("结存" & Ac_Date_Col).Caption = "结存"
                fgFastOut.Cols("结存" & Ac_Date_Col).Width = col_Date_Width
                fgFastOut.Cols("结存" & Ac_Date_Col).Style = fgFastOut.Styles("Left")
                fgFastOut.Cols("结存" & Ac_Date_Col).AllowEditing = False
                fgFastOut.Cols("结存" & Ac_Date_Col).UserData = Ac_Date

            Next
            Combine_Names.AddRange(New String() {"入库合计", "出库合计"})
            fgFastOut.Cols("入库合计").Style = fgFastOut.Styles("In")
            fgFastOut.Cols("出库合计").Style = fgFastOut.Styles("Out")
            fgFastOut.Cols("入库合计").AllowEditing = False
            fgFastOut.Cols("出库合计").AllowEditing = False

            ' A second fixed row is added for the upper titles. Rows(0).Move(1) below then moves
            ' the bound caption row down, so row 1 shows 入库, 出库 and 结存 while row 0 receives the
            ' Combine_Names text.
            fgFastOut.Rows.Fixed = 2
            fgFastOut.AllowMergingFixed = AllowMergingEnum.Free

            '日期欄
            '------------上層title---------------
            fgFastOut.Rows(0).Move(1)
            ' Row 0 holds text titles such as the date with its weekday, so it is typed as String.
            fgFastOut.Rows(0).DataType = Type.GetType("System.String")
            ' Centering both fixed rows keeps the merged titles and the captions centered over
            ' their columns.
            fgFastOut.Rows(0).TextAlignFixed = TextAlignEnum.CenterCenter
            fgFastOut.Rows(0).TextAlign = TextAlignEnum.CenterCenter
            fgFastOut.Rows(1).TextAlign = TextAlignEnum.CenterCenter
            ' Column i of the grid takes Combine_Names(i - 1), because column 0 holds the row
            ' numbers. Combine_Names must list the same columns in the same order as PS_tb, or the
            ' upper titles shift.
            For i As Integer = 1 To fgFastOut.Cols.Count - 1
                ' For example, column 1 gets Program_ID, column 12 gets the opening column's name,
                ' and columns 13 to 15 all get the first day's title, so those three merge.
                fgFastOut(0, i) = Combine_Names(i - 1)
            Next

            '------ Allow Merging-------------------------
            fgFastOut.Rows(0).AllowMerging = True
            For j As Integer = 0 To fgFastOut.Cols.Count - 1
                fgFastOut.Cols(j).AllowMerging = True
            Next
            ' With Custom merging, adjacent cells with the same text merge only where rows or
            ' columns allow it, and here that is row 0 across all columns.
            fgFastOut.AllowMerging = AllowMergingEnum.Custom

            ' Program names repeat on consecutive rows, so the 项目 column is merged.
            MergeCol(fgFastOut, 2, "项目")
            ' With a single program selected, the program column carries no extra information.
            If OutProgram_ID > 0 Then cfg_Hide_Columns(fgFastOut, "项目", False)
            ' Widths are set after binding because binding recreates the columns.
            cfg_Set_Width(fgFastOut, "项目", 40)
            cfg_Set_Width(fgFastOut, "产品通称", 150)
            cfg_Set_Width(fgFastOut, "No", 40)
            cfg_Set_Width(fgFastOut, Col_Left_0, 70)
            ' The ID columns are hidden, not removed, so they can still be found by column name.
            cfg_Hide_Columns(fgFastOut, "Program_ID,Product_ID,Item_ID,IV_ID", False)
            ' Only these three columns are sized to their contents. The others keep the fixed
            ' widths set above.
            cfg_AutoSize_Columns(fgFastOut, "PS_ID,版本,客户零件号", 0)

            ' Freezing at the opening balance column keeps the product columns in view while the
            ' date columns scroll.
            fgFastOut.Cols.Frozen = fgFastOut.Cols(Col_Left_0).Index

            '-----給予 Alternate Style----------
            For ir As Integer = fgFastOut.Rows.Fixed To fgFastOut.Rows.Count - 1 Step 2
                ' Stepping by 2 from the first data row shades every other row. Only the listed
                ' product columns and the opening column are shaded, so the day columns keep their
                ' In, Out and Left styles.
                fgFastOut.SetCellStyle(ir, fgFastOut.Cols("NO").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(ir, fgFastOut.Cols("PS_ID").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(ir, fgFastOut.Cols("产品通称").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(ir, fgFastOut.Cols("客户零件号").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(ir, fgFastOut.Cols("名称").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(ir, fgFastOut.Cols("版本").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(ir, fgFastOut.Cols(Col_Left_0).Index, fgFastOut.Styles("Alternate"))
            Next

            ' This runs after the grid is bound and laid out, so it sees the final rows and
            ' columns.
            Set_Cell_Product_Image(fgFastOut)

            ' These are the same identity columns that get the alternate shading, without No and
            ' the opening column.
            Set_UserStyle(fgFastOut, "PS_ID,产品通称,名称,客户零件号,版本")

        End If


    End Sub

End Class
