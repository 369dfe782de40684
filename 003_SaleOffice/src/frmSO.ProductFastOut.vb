' Builds a day-by-day stock grid for the selected customer, showing each product's in, out and
' balance quantities from the start date to the end date, plus an opening balance and totals. The
' control path runs from combo-box values, through SQL strings that pick the products, into one
' result table. That table gains an opening-balance column, three columns per day and two total
' columns. Its cells are filled from four query results looked up by product and date, and the
' table is then bound to fgFastOut. The grid is given a second header row whose equal labels merge
' over each day's three columns.
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl
Imports ERP

Partial Public Class frmSO
    Inherits Form

    Private Sub Sub_FastOut_ByProduct()

        ' All three combos must hold numeric values; otherwise the method does nothing and the
        ' grid keeps its previous contents.
        If IsNumeric(cboOutCF.SelectedValue) AndAlso IsNumeric(cboOutProgram.SelectedValue) AndAlso IsNumeric(cboOutTitle.SelectedValue) Then


            '******************************************************************************************************************************************
            OutCF_ID = CInt(cboOutCF.SelectedValue) : OutCF_Name = cboOutCF.Text : OutProgram_ID = CInt(cboOutProgram.SelectedValue) : OutAc_Title = CInt(cboOutTitle.SelectedValue) : OutCF_Base_ID = 0 : Out_SD = dtpOutSD.Value.Date : Out_ED = dtpOutED.Value.Date
            ' OutStatus is set only for titles 802 and 811; for any other title it keeps whatever
            ' value it held before this call, and every later query filters on it.
            If OutAc_Title = ERP.Ac_Title.Title_No.Title_802_Customer_Take Then OutStatus = LotStatus.OutSource_In
            If OutAc_Title = ERP.Ac_Title.Title_No.Title_811_Customer_Backup Then OutStatus = LotStatus.Machining_In

            '**************************************************************************************************************************************************************
            '试单进出快捷 
            '**************************************************************************************************************************************************************

            Dim Is_cboFastOut_CF_Base_Effecient As Boolean = False


            ' The flag becomes True only when a base is picked and at least one CF_Base_Program
            ' row carries its CFB_ID; a base with no linked programs is treated as if no base were
            ' picked when products are listed.
            If IsNumeric(cboFastOut_CF_Base.SelectedValue) Then


                OutCF_Base_ID = CInt(cboFastOut_CF_Base.SelectedValue)
                Dim ObjFastOut_CF_Base As New t_CF_Base(OutCF_Base_ID)

                Dim ObjFastOut_CF_Base_Program As New t_CF_Base_Program
                Is_cboFastOut_CF_Base_Effecient = ObjFastOut_CF_Base_Program.Exist("CFB_ID", OutCF_Base_ID)

            End If
            '**************************************************************************************************************************************************************
            '**************************************************************************************************************************************************************

            Dim _OutSD As Date : _OutSD = dtpOutSD.Value.Date
            Dim _OutED As Date : _OutED = dtpOutED.Value.Date

            ' The opening-balance column is labelled with the day before the start date, so a
            ' range starting on day D shows a balance "as of D minus one" ahead of D's own
            ' columns.
            Dim _OutEdT As Date = DateAdd(DateInterval.Day, -1, _OutSD)

            Dim Out_T0 As String = "结存" & _OutEdT.ToShortDateString

            Dim Inv_Table As String = iBook.Inv_Table

            Dim Prds_I As String

            ' Each product query below branches the same three ways: a chosen program limits to
            ' that program; otherwise no effective base falls back to all programs linked to
            ' OutCF_ID through CU_PM; otherwise the programs linked to the base through
            ' CF_Base_Program are used. Prds_I takes products with inventory rows at OutStatus,
            ' regardless of date.
            If OutProgram_ID > 0 Then
                Prds_I = "Select Distinct Inv.Product_ID,Pm_PD.No From " & Inv_Table & " As Inv " & _
                                         " Inner Join Product On Inv.Product_ID=Product.Product_ID " & _
                                         " Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " & _
                         " Where Inv.Status_ID=" & OutStatus & " And Pm_PD.Program_ID=" & OutProgram_ID
            Else
                If OutCF_Base_ID = 0 OrElse Is_cboFastOut_CF_Base_Effecient = False Then


                    Prds_I = "Select Distinct Inv.Product_ID,Pm_PD.No From " & Inv_Table & " As Inv " & _
                                                          " Inner Join Product On Inv.Product_ID=Product.Product_ID " & _
                                                          " Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " & _
                                                          " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " & _
                                  " Where Inv.Status_ID=" & OutStatus & " And Cu_Pm.CF_ID=" & OutCF_ID

                Else


                    Prds_I = "Select Distinct Inv.Product_ID,Pm_PD.No From " & Inv_Table & " As Inv " & _
                                                         " Inner Join Product On Inv.Product_ID=Product.Product_ID " & _
                                                         " Inner Join Pm_PD On Pm_PD.Product_ID=Product.Product_ID " & _
                                                         " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " & _
                                 " Where Inv.Status_ID=" & OutStatus & " And CF_Base_Program.CFB_ID=" & OutCF_Base_ID

                End If

            End If


            Dim Prds_AC As String
            ' Prds_AC takes products with any account entry dated inside the range, with no status
            ' filter, using the same three-way program scope as Prds_I.
            If OutProgram_ID > 0 Then
                Prds_AC = "Select Distinct Ac.Product_ID,Pm_PD.No From " & iBook.Ac_Table & " As AC " & _
                            " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " & _
                            " Where Pm_PD.Program_ID=" & OutProgram_ID & " And Ac_Date Between '" & _OutSD & "' And '" & _OutED & "' "
            Else
                If OutCF_Base_ID = 0 OrElse Is_cboFastOut_CF_Base_Effecient = False Then


                    Prds_AC = "Select Distinct Ac.Product_ID,Pm_PD.No From " & iBook.Ac_Table & " As AC " & _
                                " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " & _
                                " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " & _
                                " Where Cu_Pm.CF_ID=" & OutCF_ID & " And Ac_Date Between '" & _OutSD & "' And '" & _OutED & "' "
                Else

                    Prds_AC = "Select Distinct Ac.Product_ID,Pm_PD.No From " & iBook.Ac_Table & " As AC " & _
                                 " Inner Join Pm_PD On Pm_PD.Product_ID=Ac.Product_ID " & _
                                 " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " & _
                                 " Where CF_Base_Program.CFB_ID=" & OutCF_Base_ID & " And Ac_Date Between '" & _OutSD & "' And '" & _OutED & "' "
                End If

            End If


            Dim Prds_X As String
            If OutProgram_ID > 0 Then
                Prds_X = "Select Product.Product_ID,Pm_PD.No From Pm_PD " & _
                            " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " & _
                             " Where Pm_PD.Program_ID=" & OutProgram_ID
            Else
                If OutCF_Base_ID = 0 OrElse Is_cboFastOut_CF_Base_Effecient = False Then

                    Prds_X = "Select Product.Product_ID,Pm_PD.No From Pm_PD " & _
                                " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " & _
                                " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " & _
                                " Where Cu_Pm.CF_ID=" & OutCF_ID
                Else

                    Prds_X = "Select Product.Product_ID,Pm_PD.No From Pm_PD " & _
                                " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " & _
                                " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " & _
                                " Where CF_Base_Program.CFB_ID=" & OutCF_Base_ID
                End If

            End If
            ' Top 0 yields no rows but keeps the Product_ID and No columns, so the three-way
            ' UNIONs below still have matching column lists.
            Prds_X = "Select Top 0 0 As Product_ID, 0 As No "

            Dim Prds As String
            ' The candidate set PS is the UNION of the product queries, so a product found both in
            ' inventory and in the account entries appears once per distinct (Product_ID, No)
            ' pair.
            If OutProgram_ID > 0 Then
                Prds = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,Product.Abb As 产品通称," & _
                " Product.Product_Chinese_Name As 名称, " & _
                  "  Product.Product_PartNo As 客户零件号  From Pm_PD " & _
                          " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " & _
                           " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " & _
                            " Inner Join (" & Prds_I & " Union " & Prds_AC & " Union " & Prds_X & ") As PS On PS.Product_ID=Product.Product_ID " & _
                  " Where Pm_PD.Program_ID=" & OutProgram_ID & " Order By PS.No "
            Else
                If OutCF_Base_ID = 0 OrElse Is_cboFastOut_CF_Base_Effecient = False Then


                    Prds = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,Product.Abb As 产品通称," & _
                                                       " Product.Product_Chinese_Name As 名称, " & _
                                                         "  Product.Product_PartNo As 客户零件号  From Pm_PD " & _
                                                                 " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " & _
                                                                  " Inner Join CU_PM On Pm_PD.Program_ID=Cu_Pm.Program_ID " & _
                                                                  " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " & _
                                                             " Inner Join (" & Prds_I & " Union " & Prds_AC & " Union " & Prds_X & ") As PS On PS.Product_ID=Product.Product_ID And Isnull(PM_PD.No,0)=Isnull(PS.No,0) " & _
                                                         " Where Cu_Pm.CF_ID=" & OutCF_ID & " Order By Cu_Pm.CF_Pm_No,Pm_PD.Program_ID,PS.No "
                Else

                    Prds = "Select Pm_PD.Program_ID,Program.Program_Name As 项目,PS.No,Product.Product_ID,Product.Abb As 产品通称," & _
                                                       " Product.Product_Chinese_Name As 名称, " & _
                                                         "  Product.Product_PartNo As 客户零件号  From Pm_PD " & _
                                                                 " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " & _
                                                                  " Inner Join CF_Base_Program On Pm_PD.Program_ID=CF_Base_Program.Program_ID " & _
                                                                 " Inner Join Program On Pm_PD.Program_ID=Program.Program_ID " & _
                                                             " Inner Join (" & Prds_I & " Union " & Prds_AC & " Union " & Prds_X & ") As PS On PS.Product_ID=Product.Product_ID And Isnull(PM_PD.No,0)=Isnull(PS.No,0) " & _
                                                         " Where CF_Base_Program.CFB_ID=" & OutCF_Base_ID & " Order By Pm_PD.Program_ID,PS.No "
                End If
            End If

            ' T_Prds starts with the seven query columns, so the opening-balance column added next
            ' sits at column index 8 once the grid adds its fixed column 0.
            Dim T_Prds As DataTable = DC.GetTable(Prds, True)

            Call DC.Build_DataTable_Add_Column(T_Prds, Out_T0, "System.Int32", Nothing)


            ' The loop runs DateDiff+1 times, inclusive of both ends; a range whose end is three
            ' days after its start adds 4 days times 3 columns, which is 12 columns. The column
            ' names carry the short date, so the lookups later must build the same strings.
            For i As Integer = 0 To DateDiff(DateInterval.Day, _OutSD, _OutED)

                Dim _Day As Date = DateAdd(DateInterval.Day, i, _OutSD)
                Dim Day As String = _Day.ToShortDateString
                Call DC.Build_DataTable_Add_Column(T_Prds, "入库" & Day, "System.Int32", Nothing)
                Call DC.Build_DataTable_Add_Column(T_Prds, "出库" & Day, "System.Int32", Nothing)
                Call DC.Build_DataTable_Add_Column(T_Prds, "结存" & Day, "System.Int32", Nothing)

            Next


            Call DC.Build_DataTable_Add_Column(T_Prds, "入库合计", "System.Int32", Nothing)
            Call DC.Build_DataTable_Add_Column(T_Prds, "出库合计", "System.Int32", Nothing)
            '*************************************************************************************************

            '*************************************************************************************************
            Dim prdsT As String = " Select Distinct Product_ID From (" & Prds_I & " Union " & Prds_AC & " Union " & Prds_X & ") As PSU "
            ' prdsAC holds only products with entries inside the range and feeds the per-day
            ' tables, while prdsT also covers inventory-only products and feeds the opening
            ' balance.
            Dim prdsAC As String = " Select Distinct Product_ID From (" & Prds_AC & ") As IOPS "

            ' The opening balance sums Ac_IO*Ac_Quantity over every entry before the start date at
            ' OutStatus whose lot's Des_ID is OutCF_ID. It is not narrowed by the base, so it
            ' covers the whole customer.
            Dim TblOut_0 As DataTable = DC.GetTable("Select PS.Product_ID, Sum(Ac_IO*Ac_Quantity) As Inv0" & _
                                                    " From " & iBook.Ac_Table & " As Ac " & _
                                                    " Inner Join (" & prdsT & ") As PS On Ps.Product_ID=Ac.Product_ID " & _
                                                    " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " & _
                                                    " Where Ac_Date<'" & _OutSD & "' And Status_ID=" & OutStatus & " And LotX.Des_ID=" & OutCF_ID & _
                                        " Group By PS.Product_ID ", True)

            '*************************************************************************************************


            '*************************************************************************************************
            Dim TblInOut_I2 As DataTable = DC.GetTable("Select Ac.Product_ID," & _
                                " Ac_Date, " & _
                                " Sum(Case When Ac.Ac_Title_ID In (800,801,804,807,808,840,841,843) Then Ac_IO*Ac_Quantity Else 0 End) As InQ " & _
            " From " & iBook.Ac_Table & " As Ac " & _
            " Inner Join (" & prdsAC & ") As PS On Ac.Product_ID=PS.Product_ID " & _
        " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID" & _
       " Where Ac.Ac_Date Between '" & _OutSD & "' And '" & _OutED & "'" & _
                     " And Ac.Ac_Title_ID In (800,801,804,807,808,840,841,843) " & _
                    " And Ac.Status_ID=" & OutStatus & " And LotX.Des_ID=" & OutCF_ID & _
                     " Group By Ac.Product_ID, Ac.Ac_Date ", True)

            Dim TblInOut_O As DataTable
            ' This test checks OutCF_Base_ID alone, not the effectiveness flag. Whenever a base is
            ' picked, outs are limited to account sheets whose Sub_Entity_ID is that base, even
            ' when the product lists fell back to the whole customer.
            If OutCF_Base_ID = 0 Then
                ' Out quantities use the selected title only, and are grouped by the program
                ' recorded in Sale_Value; entries with no Sale_Value row land under program 0.
                TblInOut_O = DC.GetTable("Select Isnull(Sale_Value.Program_ID,0) As Program_ID, Ac.Product_ID," & _
                                " Ac_Date, " & _
                                " Sum(Ac_Quantity) As OutQ " & _
                " From " & iBook.Ac_Table & " As Ac " & _
                " Inner Join (" & prdsAC & ") As PS On Ac.Product_ID=PS.Product_ID " & _
            " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " & _
             " Left join Sale_Value on Sale_Value.Ac_Book_ID =" & iBook.ID & " and Sale_Value.Ac_ID=ac.ac_id" & _
           " Where Ac.Ac_Date Between '" & _OutSD & "' And '" & _OutED & "'" & _
                     " And Ac.Ac_Title_ID =  " & OutAc_Title & _
                    " And Ac.Status_ID=" & OutStatus & " And LotX.Des_ID=" & OutCF_ID & _
                     " Group By Sale_Value.Program_ID, Ac.Product_ID, Ac.Ac_Date ", True)
            Else
                TblInOut_O = DC.GetTable("Select Isnull(Sale_Value.Program_ID,0) As Program_ID, Ac.Product_ID," & _
                             " Ac_Date, " & _
                             " Sum(Ac_Quantity) As OutQ " & _
             " From " & iBook.Ac_Table & " As Ac " & _
             " Inner Join " & iBook.Bu.Account_Sheet_Table & " As Ast On Ast.SID=Ac.SID " & _
               " Inner Join (" & prdsAC & ") As PS On Ac.Product_ID=PS.Product_ID " & _
         " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID " & _
         " Left join Sale_Value on Sale_Value.Ac_Book_ID =" & iBook.ID & " and Sale_Value.Ac_ID=ac.ac_id " & _
        " Where Ac.Ac_Date Between '" & _OutSD & "' And '" & _OutED & "'" & _
                  " And Ac.Ac_Title_ID =  " & OutAc_Title & _
                 " And Ac.Status_ID=" & OutStatus & " And LotX.Des_ID=" & OutCF_ID & " And Ast.Sub_Entity_ID=" & OutCF_Base_ID & _
                 " Group By Sale_Value.Program_ID,Ac.Product_ID, Ac.Ac_Date ", True)
            End If

            ' For each product and day in the range, the highest Ac_ID among entries at OutStatus
            ' for the customer's lots is selected, with no title filter, so any kind of entry can
            ' set that day's balance.
            Dim prdLAcILeft As String = "Select Max(Ac_ID) As LastAc_ID, Ac.Product_ID, Ac_Date " & _
                " From " & iBook.Ac_Table & " As Ac" & _
                " Inner Join (" & prdsAC & ") As PS On Ac.Product_ID=PS.Product_ID " & _
             " Inner Join " & iBu.Lot_Table & " As LotX On LotX.LotID=Ac.LotID" & _
            " Where Ac.Ac_Date Between '" & _OutSD & "' And '" & _OutED & "'" & _
                    " And Ac.Status_ID=" & OutStatus & " And LotX.Des_ID=" & OutCF_ID & _
                    " Group By Ac.Product_ID, Ac_Date "
            ' Joining back on that Ac_ID takes the Ac_Left stored on that single entry as the
            ' product's balance for the day; days without entries have no row here.
            Dim TblInOut_IX As DataTable = DC.GetTable("Select Ac2.Product_ID," & _
                " Ac2.Ac_Date," & _
                " Ac2.Ac_Left" & _
              " From " & iBook.Ac_Table & " As Ac2 " & _
                " Inner Join (" & prdLAcILeft & ") As IOX On IOX.LastAc_ID=Ac2.Ac_ID ", True)

            ' The opening balance is filled in its own pass before the day loop, so every row has
            ' a value (0 when TblOut_0 has no row for the product) before the day loop runs.
            For R As Integer = 0 To T_Prds.Rows.Count - 1

                Dim Product_ID As Int32 = T_Prds.Rows(R).Item("Product_ID")

                T_Prds.Rows(R).Item(Out_T0) = DC.Isnull(DC.Find_In_Table(TblOut_0, "Product_ID", Product_ID, "Inv0"), 0)

            Next

            For R As Integer = 0 To T_Prds.Rows.Count - 1

                Dim Product_ID As Int32 = T_Prds.Rows(R).Item("Product_ID")
                ' Program_ID comes from the Pm_PD row, so the same product listed under two
                ' programs keeps separate out quantities. The in quantities and balances are
                ' matched by product only and repeat on both rows.
                Dim Program_ID As Int32 = DC.Isnull(T_Prds.Rows(R).Item("Program_ID"), 0)

                For i As Integer = 0 To DateDiff(DateInterval.Day, _OutSD, _OutED)

                    Dim _Day As Date = DateAdd(DateInterval.Day, i, _OutSD)
                    Dim Day As String = _Day.ToShortDateString

                    ' DC.Isnull turns a missing match into 0 for the in and out quantities.
                    Dim Qi As Int32 = DC.Isnull(DC.Find_In_Table(TblInOut_I2, "Product_ID,Ac_Date", New Object() {Product_ID, _Day}, "InQ"), 0)
                    ' The out lookup keys on program, product and day; an out grouped under
                    ' program 0 only matches a row whose Program_ID is 0.
                    Dim Qo As Int32 = DC.Isnull(DC.Find_In_Table(TblInOut_O, "Program_ID,Product_ID,Ac_Date", New Object() {Program_ID, Product_ID, _Day}, "OutQ"), 0)


                    ' Zero quantities are not written, so those cells stay DBNull and show blank
                    ' instead of 0.
                    If Qi <> 0 Then T_Prds.Rows(R).Item("入库" & Day) = Qi
                    If Qo <> 0 Then T_Prds.Rows(R).Item("出库" & Day) = Qo

                    Dim Left As Object = DC.Find_In_Table(TblInOut_IX, "Product_ID,Ac_Date", New Object() {Product_ID, _Day}, "Ac_Left")

                    ' A DBNull result means the product had no entry that day; the balance is then
                    ' delegated to Get_Ac_Left_ByProduct with the opening-balance and
                    ' daily-balance tables, the product and the day.
                    If Not IsDBNull(Left) Then
                        T_Prds.Rows(R).Item("结存" & Day) = Left
                    Else
                        T_Prds.Rows(R).Item("结存" & Day) = Get_Ac_Left_ByProduct(TblOut_0, TblInOut_IX, Product_ID, _Day)
                    End If

                Next

                ' The in total sums InQ over all days for the product. The out total also keys on
                ' Program_ID, so it matches only the outs counted in that row's daily cells.
                T_Prds.Rows(R).Item("入库合计") = DC.Find_In_Table_Compute(TblInOut_I2, "Product_ID", New Object() {Product_ID}, "Sum(InQ)")

                T_Prds.Rows(R).Item("出库合计") = DC.Find_In_Table_Compute(TblInOut_O, "Program_ID,Product_ID", New Object() {Program_ID, Product_ID}, "Sum(OutQ)")
                '*************************************************************************************************

            Next

            ' Merged ranges from an earlier run are cleared before rebinding, because column
            ' positions change with the date range.
            fgFastOut.MergedRanges.Clear()
            fgFastOut.DataSource = T_Prds

            ' Column 0 gets a running row number starting at 1 on the first non-fixed row.
            For i As Integer = fgFastOut.Rows.Fixed To fgFastOut.Rows.Count - 1
                fgFastOut(i, 0) = i - fgFastOut.Rows.Fixed + 1
            Next

            Dim colW As Integer = 50

            ' ColCap holds one top-header label per grid column from column 1 onward, in the same
            ' order as T_Prds. It has 8 fixed labels, then 3 per day, then 2 totals; a four-day
            ' range gives 22 labels.
            Dim ColCap As New List(Of String)

            ColCap.AddRange(New String() {"Program_ID", "项目", "No", "Product_ID", "产品通称", "名称", "客户零件号", _
                                          Out_T0})

            ' Every column up to and including the opening balance is read-only; the loop relies
            ' on those columns coming first in T_Prds.
            For C As Integer = 0 To fgFastOut.Cols(Out_T0).Index
                fgFastOut.Cols(C).AllowEditing = False
            Next

            For i As Integer = 0 To DateDiff(DateInterval.Day, _OutSD, _OutED)

                Dim _Day As Date = DateAdd(DateInterval.Day, i, _OutSD)
                Dim Day As String = _Day.ToShortDateString
                Dim Day_W As String = _Day.ToShortDateString & "(" & DC.Get_WeekDay_Chinese_BriefName(_Day) & ")"

                ' The same day label is added three times so the three adjacent header cells hold
                ' equal text and merge into one heading over that day's in, out and balance
                ' columns.
                ColCap.AddRange(New String() {Day_W, Day_W, Day_W})

                fgFastOut.Cols("入库" & Day).Caption = "入库"
                fgFastOut.Cols("入库" & Day).Width = colW
                fgFastOut.Cols("入库" & Day).Style = fgFastOut.Styles("In")
                fgFastOut.Cols("入库" & Day).AllowEditing = False
                ' Each day column stores its Date in UserData, so code handling a cell can read
                ' the day without parsing the column name.
                fgFastOut.Cols("入库" & Day).UserData = _Day

                fgFastOut.Cols("出库" & Day).Caption = "出库"
                fgFastOut.Cols("出库" & Day).Width = colW
                fgFastOut.Cols("出库" & Day).Style = fgFastOut.Styles("Out")
                ' Of all the columns set up here, only the per-day 出库 columns are left editable.
                fgFastOut.Cols("出库" & Day).AllowEditing = True
                fgFastOut.Cols("出库" & Day).UserData = _Day

                fgFastOut.Cols("结存" & Day).Caption = "结存"
                fgFastOut.Cols("结存" & Day).Width = colW
                fgFastOut.Cols("结存" & Day).Style = fgFastOut.Styles("Left")
                fgFastOut.Cols("结存" & Day).AllowEditing = False
                fgFastOut.Cols("结存" & Day).UserData = _Day

            Next

            ColCap.AddRange(New String() {"入库合计", "出库合计"})


            fgFastOut.Cols("入库合计").Style = fgFastOut.Styles("In")
            fgFastOut.Cols("出库合计").Style = fgFastOut.Styles("Out")
            fgFastOut.Cols("入库合计").AllowEditing = False
            fgFastOut.Cols("出库合计").AllowEditing = False

            ' A second fixed row is added. Free merging on fixed cells lets adjacent header cells
            ' with equal text join.
            fgFastOut.Rows.Fixed = 2
            fgFastOut.AllowMergingFixed = AllowMergingEnum.Free

            ' Row 0 is moved down to index 1, and row 0 then receives the ColCap labels in the
            ' loop below. Its DataType is set to String so date labels stay text.
            fgFastOut.Rows(0).Move(1)

            fgFastOut.Rows(0).DataType = System.Type.GetType("System.String")

            fgFastOut.Rows(0).TextAlignFixed = TextAlignEnum.CenterCenter
            fgFastOut.Rows(0).TextAlign = TextAlignEnum.CenterCenter


            fgFastOut.Rows(1).TextAlign = TextAlignEnum.CenterCenter

            '******************************************************************************************
            For i As Integer = 1 To fgFastOut.Cols.Count - 1

                ' Grid column i takes ColCap(i - 1) because column 0 is the row-number column,
                ' which has no entry in ColCap.
                fgFastOut(0, i) = ColCap.Item(i - 1)

            Next

            fgFastOut.Rows(0).AllowMerging = True
            For i As Integer = 0 To fgFastOut.Cols.Count - 1

                fgFastOut.Cols(i).AllowMerging = True

            Next


            ' Custom merging keeps data cells from merging just because their values are equal;
            ' merging in the scrollable area follows MergedRanges, which were cleared above.
            fgFastOut.AllowMerging = AllowMergingEnum.Custom
            '**************************************************************************************



            Call CCommon.MergeCol(fgFastOut, 2, "项目")

            ' This call is made only when one program is chosen, in which case every row shares
            ' the same 项目 value.
            If OutProgram_ID > 0 Then
                Call CCommon.cfg_Hide_Columns(fgFastOut, "项目", False)
            End If
            Call CCommon.cfg_Set_Width(fgFastOut, "项目", 40)

            Call CCommon.cfg_Set_Width(fgFastOut, "产品通称", 150)
            Call CCommon.cfg_Set_Width(fgFastOut, "No", 40)
            Call CCommon.cfg_Set_Width(fgFastOut, Out_T0, 70)


            Call CCommon.cfg_Hide_Columns(fgFastOut, "Program_ID", False)

            Call CCommon.cfg_AutoSize_Columns(fgFastOut, "PS_ID,版本,客户零件号", 0)

            ' The opening-balance column sits at index 8, so Frozen = 8 keeps columns 1 through 8
            ' (names, part number and opening balance) in view while the day columns scroll.
            fgFastOut.Cols.Frozen = fgFastOut.Cols(Out_T0).Index
            '*****************************************************************************
            For r As Integer = fgFastOut.Rows.Fixed To fgFastOut.Rows.Count - 1 Step 2

                fgFastOut.SetCellStyle(r, fgFastOut.Cols("NO").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(r, fgFastOut.Cols("Product_ID").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(r, fgFastOut.Cols("产品通称").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(r, fgFastOut.Cols("客户零件号").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(r, fgFastOut.Cols("名称").Index, fgFastOut.Styles("Alternate"))
                fgFastOut.SetCellStyle(r, fgFastOut.Cols(Out_T0).Index, fgFastOut.Styles("Alternate"))

            Next
            '******************************************************************************************
            Call Set_Cell_Product_Image(fgFastOut)
            ' Product images and user styles are applied last, after the data binding, the two
            ' header rows and the alternating styles are in place.
            Call Set_UserStyle(fgFastOut, "Product_ID,产品通称,名称,客户零件号,版本")
        End If
    End Sub


End Class
