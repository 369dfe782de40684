' Loads per-product display formats and program numbers for the current AW, binds the product grid
' and colours its rows, and also builds the on-way delivery grid for one customer facility and
' date range. LoadMyProFormat fills dicProFormat, which Set_UserStyle, fgPros_EnterCell and
' Get_UserStyle all read, so it must run before LoadMyPros. btnOnWayQuery_Click first stores the
' facility and dates in OW_CF_ID, OW_SD and OW_ED; every fgOnWay_ query builder reads those fields
' rather than taking parameters. The many SelChange handlers share lblSum, which shows the sum for
' whichever grid last changed its selection.
Imports C1_Common
Imports C1_Common.CCommon
Imports DataControl
Imports DataControl.DC

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    '-- Format


#Region "FO_Product Format"
    ''' <summary>
    ''' Builds dicProNo, which maps Product_ID to its program number. Only the first row for a
    ''' product is kept, and rows whose No is 0 or less are skipped. For example, rows (Product 5,
    ''' No 2) and (Product 5, No 3) give dicProNo(5) = 2.
    ''' </summary>
    Private Sub LoadProNo()
        ' -- Load  Pro.No By AW
        Dim Sql As String = ""
        Sql &= "Select U.No, U.Product_ID " & vbCrLf
        Sql &= " From " & vbCrLf
        Sql &= " dbo.Get_Product_Program_By_AW(" & AW.f_AW_ID & ") As U " & vbCrLf
        Sql &= vbCrLf
        ' The raw table is kept in dtProNo as well as being folded into the dictionary below.
        dtProNo = GetTable(Sql, True)

        dicProNo = New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To dtProNo.Rows.Count - 1
            Dim ProID As Integer = dtProNo.Rows(i).Item("Product_ID")
            ' No is read through Isnull with 0 as the fallback, so a row without a number fails
            ' the ProNo > 0 test and stays out of the dictionary.
            Dim ProNo As Integer = Isnull(dtProNo.Rows(i).Item("No"), 0)
            If dicProNo.ContainsKey(ProID) = False AndAlso ProNo > 0 Then
                dicProNo.Add(ProID, ProNo)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds dicProFormat from AW_Product_Format for this AW, keeping one format per product.
    ''' This query filters on AW.IDValue, while the other queries in this file use AW.f_AW_ID.
    ''' </summary>
    Private Sub LoadMyProFormat()
        Dim dt As DataTable = GetTable("Select * From AW_Product_Format Where AW_ID=" & AW.IDValue, True)
        dicProFormat = New Dictionary(Of Integer, ERP.t_AW_Product_Format)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim ProID As Integer = dt.Rows(i).Item("Product_ID")
            ' When a product appears in more than one row, only the first row is used and later
            ' rows are ignored.
            If dicProFormat.ContainsKey(ProID) = False Then dicProFormat.Add(ProID, New ERP.t_AW_Product_Format(dt.Rows(i)))
        Next
    End Sub
    Private Sub btnLoadMyPros_Click(sender As Object, e As EventArgs) Handles btnLoadMyPros.Click
        LoadMyPros()
    End Sub
    ''' <summary>
    ''' Exits without touching fgPros if no business unit or AW is selected. The inner join on
    ''' PS_Version with Active = 1 means a product appears only if its current PS version is active.
    ''' </summary>
    Private Sub LoadMyPros()
        If iBu Is Nothing OrElse AW Is Nothing Then Exit Sub

        Dim Sql As String = ""
        Sql &= "Select U.CF_ID,CF_Chinese_Name As 客户, U.Program_ID,U.CF_Pm_No As 项目排序, U.Program_Name As 项目, No, U.Product_ID,PS_Version.PS_ID, "
        Sql &= "Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " & vbCrLf
        Sql &= " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本, U.Plan_Include As 计划 From" & vbCrLf
        Sql &= "dbo.Get_Product_Program_By_AW(" & AW.f_AW_ID & ") As U " & vbCrLf
        Sql &= " Inner Join Customer_Facility On Customer_Facility.CF_ID=U.CF_ID " & vbCrLf
        Sql &= "inner join Product on U.Product_ID = Product.Product_ID" & vbCrLf
        Sql &= " Inner Join PS_Version on Product.Current_PS = PS_Version.PS_ID And PS_Version.Active =1 " & vbCrLf
        ' This ordering puts rows with the same customer and program next to each other, which the
        ' MergeCol calls below need to form solid merged blocks.
        Sql &= "Order By U.CF_ID, U.CF_Pm_No, U.Program_ID,  U.No" & vbCrLf
        Sql &= vbCrLf
        fgPros.DataSource = GetTable(Sql, True)
        ' The ID columns are hidden but stay in the grid, because Set_UserStyle and
        ' fgPros_EnterCell look rows up by Product_ID.
        cfg_Hide_Columns(fgPros, "CF_ID,Program_ID,Product_ID", False)
        ' With Custom merging, only the columns flagged by the MergeCol calls that follow are
        ' merged.
        fgPros.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        MergeCol(fgPros, 1, "客户")
        MergeCol(fgPros, 1, "项目")
        MergeCol(fgPros, 1, "项目排序")
        cfg_AutoSize_Columns(fgPros, "产品通称,名称,客户零件号,版本", 0)
        cfg_WriteOnly_Columns(fgPros, "项目排序,No,计划")

        ' -- Set Image Pro No
        Dim iNoCol As Integer = fgPros.Cols("No").Index
        ' No is used as an index into img16. A value of 0 shows image 0, and a value equal to or
        ' above the image count gets no image. Set_Cell_Product_Image differs here because it
        ' skips 0.
        For j As Integer = fgPros.Rows.Fixed To fgPros.Rows.Count - 1
            Dim iNoValue As Integer = Isnull(fgPros(j, "No"), 0)
            If iNoValue < img16.Images.Count Then fgPros.SetCellImage(j, iNoCol, img16.Images(iNoValue))
        Next

        ' Applied after binding because the styles are attached to the bound rows, and it relies
        ' on dicProFormat having already been loaded.
        Set_UserStyle(fgPros)

    End Sub
    ''' <summary>
    ''' Set User Style 
    ''' </summary>
    Private Sub Set_UserStyle(fg As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal Cols As String = "PS_ID,产品通称,名称,客户零件号,版本")
        ' Names in Cols that are not grid columns are skipped by the Contains check below, so one
        ' default list works for several grids.
        Dim ARR() As String = Cols.Split(",")

        ' Goes through each product that has a saved format, finds every grid row with that
        ' Product_ID, and applies the product's style to the listed columns only. Rows of products
        ' without a format keep whatever style they already had; clearing them is left to
        ' Set_UserStyle_Normal.
        For Each ProID As Integer In dicProFormat.Keys
            Dim ListR As List(Of Integer) = cfg_Get_RowIndex(fg, "Product_ID", ProID)
            ' The style is created or updated even when no row matches, so the grid can hold
            ' styles for products it does not show.
            Dim US As C1.Win.C1FlexGrid.CellStyle = Get_UserStyle(fg, dicProFormat(ProID))
            If ListR Is Nothing = False Then
                For j As Integer = 0 To ListR.Count - 1
                    Dim iR As Integer = ListR(j)
                    For k As Integer = 0 To ARR.Count - 1
                        If fg.Cols.Contains(ARR(k)) Then
                            fg.SetCellStyle(iR, fg.Cols(ARR(k)).Index, US)
                        End If
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the same program-number images as LoadMyPros, but leaves cells whose No is 0 without an
    ''' image.
    ''' </summary>
    Private Sub Set_Cell_Product_Image(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim iNoCol As Integer = fg.Cols("No").Index
        For j As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            Dim iNoValue As Integer = Isnull(fg(j, "No"), 0)
            If iNoValue <> 0 And iNoValue < img16.Images.Count Then
                fg.SetCellImage(j, iNoCol, img16.Images(iNoValue))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Resets the listed columns of every data row to the grid's built-in Normal style, which
    ''' undoes Set_UserStyle.
    ''' </summary>
    Private Sub Set_UserStyle_Normal(fg As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByVal Cols As String = "PS_ID,产品通称,名称,客户零件号,版本")
        Dim ARR() As String = Cols.Split(",")
        For j As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            For k As Integer = 0 To ARR.Count - 1
                If fg.Cols.Contains(ARR(k)) Then fg.SetCellStyle(j, fg.Cols(ARR(k)).Index, "Normal")
            Next
        Next
    End Sub
    ''' <summary>
    ''' Resets only the rows of one product, so other products keep their formats.
    ''' </summary>
    Private Sub Set_UserStyle_Normal(fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal Product_ID As Integer, Optional ByVal Cols As String = "PS_ID,产品通称,名称,客户零件号,版本")
        Dim ARR() As String = Cols.Split(",")
        Dim ListR As List(Of Integer) = cfg_Get_RowIndex(fg, "Product_ID", Product_ID)
        If ListR Is Nothing = False Then
            For j As Integer = 0 To ListR.Count - 1
                Dim iR As Integer = ListR(j)
                For k As Integer = 0 To ARR.Count - 1
                    If fg.Cols.Contains(ARR(k)) Then
                        fg.SetCellStyle(iR, fg.Cols(ARR(k)).Index, "Normal")
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses one named style per product. For example, product 42 gets the style "Product_ID=42". An
    ''' existing style is reused, so calling this again changes the colours and font of every cell
    ''' that already uses it, instead of adding a new style.
    ''' </summary>
    Private Function Get_UserStyle(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal PF As ERP.t_AW_Product_Format)
        Dim US As C1.Win.C1FlexGrid.CellStyle
        Dim StyleName As String = "Product_ID=" & PF.f_Product_ID

        ' -- Get UserStyle
        If fg.Styles.Contains(StyleName) Then
            US = fg.Styles(StyleName)
        Else
            US = fg.Styles.Add(StyleName)
        End If

        US.BackColor = AA.Color_From_Name(PF.f_BackColor)
        US.ForeColor = AA.Color_From_Name(PF.f_ForeColor)
        ' Starts from the grid's own font, so the family and size stay the same and only the style
        ' from Get_Font_Style is applied.
        US.Font = New Font(fg.Font, PF.Get_Font_Style)

        Return US
    End Function
    ''' <summary>
    ''' Shows the current product's abbreviation in lblMyPro_Format using that product's saved
    ''' format, and sets the bold and italic boxes to match. A product without a saved format falls
    ''' back to black text on white, the form's font, and both boxes cleared.
    ''' </summary>
    Private Sub fgPros_EnterCell(sender As Object, e As EventArgs) Handles fgPros.EnterCell
        If fgPros.DataSource Is Nothing = False AndAlso fgPros.Cols.Contains("Product_ID") AndAlso fgPros.Row >= 0 Then
            Dim iProID As Integer = fgPros(fgPros.Row, "Product_ID")
            Dim sProName As String = fgPros(fgPros.Row, "产品通称")

            lblMyPro_Format.Text = sProName
            If dicProFormat.ContainsKey(iProID) Then
                Dim PF As ERP.t_AW_Product_Format = dicProFormat(iProID)
                ' FontStyle is a flags enum with Regular = 0, Bold = 1 and Italic = 2. Adding each
                ' flag at most once gives the same result as Or: bold plus italic gives 3.
                Dim FontStyle As FontStyle = FontStyle.Regular
                lblMyPro_Format.ForeColor = AA.Color_From_Name(PF.f_ForeColor)
                lblMyPro_Format.BackColor = AA.Color_From_Name(PF.f_BackColor)
                If PF.f_FontBold Then
                    FontStyle += FontStyle.Bold
                End If
                If PF.f_FontItalic = True Then
                    FontStyle += FontStyle.Italic
                End If
                ' Builds from the form's Font, whereas the grid styles build from fg.Font, so the
                ' preview and the grid can differ in family or size.
                Dim F As New Font(Font, FontStyle)
                lblMyPro_Format.Font = F
                cbFormat_Bold.Checked = PF.f_FontBold
                cbFormat_Italic.Checked = PF.f_FontItalic
            Else
                lblMyPro_Format.ForeColor = Color.Black
                lblMyPro_Format.BackColor = Color.White
                lblMyPro_Format.Font = Font
                cbFormat_Bold.Checked = False
                cbFormat_Italic.Checked = False
            End If
        End If
    End Sub
#End Region

    Private Sub UcDeliveryContent_Load(sender As Object, e As EventArgs) Handles UcDeliveryContent.Load
    End Sub
    ''' <summary>
    ''' Each selection handler in this group writes the total of the selected cells of its own grid
    ''' into the shared lblSum. Any exception is swallowed, so a failed sum leaves the previous text
    ''' in place.
    ''' </summary>
    Private Sub fgAc_SelChange(sender As Object, e As EventArgs) Handles fgAc.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(fgAc)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub fgAcNG_SelChange(sender As Object, e As EventArgs) Handles fgAcNG.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(fgAcNG)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The DataGridView handlers use AA.DV_SelectedCell_Sum_String instead of the C1FlexGrid
    ''' helper, but update the same label in the same way.
    ''' </summary>
    Private Sub dgvLot_SelectionChanged(sender As Object, e As EventArgs) Handles dgvLot.SelectionChanged
        Try
            lblSum.Text = AA.DV_SelectedCell_Sum_String(dgvLot)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub fgCheckSumSHB_SelChange(sender As Object, e As EventArgs) Handles fgCheckSumSHB.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(fgCheckSumSHB)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub fgCheckSumSO_SelChange(sender As Object, e As EventArgs) Handles fgCheckSumSO.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(fgCheckSumSO)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub dgvCD_Out_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCD_Out.SelectionChanged
        Try
            lblSum.Text = AA.DV_SelectedCell_Sum_String(dgvCD_Out)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub dgvCD_In_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCD_In.SelectionChanged
        Try
            lblSum.Text = AA.DV_SelectedCell_Sum_String(dgvCD_In)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cfgSale_SelChange(sender As Object, e As EventArgs) Handles cfgSale.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(cfgSale)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub cfgChecked_SelChange(sender As Object, e As EventArgs) Handles cfgChecked.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(cfgChecked)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub cfgNotCheck_SelChange(sender As Object, e As EventArgs) Handles cfgNotCheck.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(cfgNotCheck)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub cfgInvoice_SelChange(sender As Object, e As EventArgs) Handles cfgInvoice.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(cfgInvoice)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub fgMR_SelChange(sender As Object, e As EventArgs) Handles fgMR.SelChange
        Try
            lblSum.Text = CCommon.CFG_SelectedCell_Sum_String(fgMR)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub dgvRDetail_SelectionChanged(sender As Object, e As EventArgs) Handles dgvRDetail.SelectionChanged
        Try
            lblSum.Text = AA.DV_SelectedCell_Sum_String(dgvRDetail)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cbShowReportDetail_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowReportDetail.CheckedChanged
        ' Unchecking the box collapses the detail panel, and checking it shows the panel again.
        scReport_Detail.Panel2Collapsed = Not cbShowReportDetail.Checked
    End Sub

#Region "OnWay"
    ''' <summary>
    ''' A non-numeric facility selection clears the grid. Otherwise the filter values are stored in
    ''' the OW_ fields before any fgOnWay_ helper runs, because every helper builds its SQL from
    ''' those fields.
    ''' </summary>
    Private Sub btnOnWayQuery_Click(sender As Object, e As EventArgs) Handles btnOnWayQuery.Click
        If IsNumeric(cboOnWayDesCF.SelectedValue) = False Then fgOnWay.DataSource = Nothing : Exit Sub
        Dim CF_ID As Integer = cboOnWayDesCF.SelectedValue
        ' .Date drops the time of day, so each Between in the helpers compares from midnight of SD
        ' to midnight of ED.
        Dim SD As Date = dtpOnWaySD.Value.Date
        Dim ED As Date = dtpOnWayED.Value.Date
        OW_CF_ID = CF_ID
        OW_SD = SD
        OW_ED = ED

        Dim dtL As DataTable = fgOnWay_Basic_Data()
        ' Nothing means no delivery sheets matched, so the delivery and arrival queries are not
        ' built at all.
        If dtL Is Nothing Then fgOnWay.DataSource = Nothing : Exit Sub
        Dim dtDA As DataTable = fgOnWay_dtDeliveryAc()
        Dim dtD As DataTable = fgOnWay_dtDelivery()
        Dim dtA As DataTable = fgOnWay_dtArrive()

        ' -- Add match_table to dtProduct_PS (ps_version)
        fgOnWay_Basic_Data_Extend(dtL, dtD, dtDA, dtA)

        ' Merged ranges from the previous query are cleared before rebinding, so they are not laid
        ' over the new rows. They are rebuilt by fgOnWay_Format_Merge after binding.
        fgOnWay.MergedRanges.Clear()
        fgOnWay.DataSource = dtL

        ' -- Format Merge Range
        fgOnWay_Format_Merge(dtD, dtDA)
    End Sub

    ''' <summary>
    ''' Collects the distinct PS versions that occur in the period for this facility. For each
    ''' account book used by the matching delivery sheets, it adds a SELECT on that book's own table
    ''' limited to titles 657 and 658, and also adds versions from iBook's table whose Ac_Entity is
    ''' the facility. The left join on the facility's program list keeps products that have no
    ''' program, with empty program columns.
    ''' </summary>
    Private Function fgOnWay_Basic_Data() As DataTable
        Dim dt As DataTable = GetTable("Select Distinct Account_Delivery_Sheet.Ac_Book_ID " & _
                                       " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & _
                                       " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & _
                                       " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & " And Account_Delivery.Bu_ID=" & iBu.ID, True)
        ' Returning early also keeps tSQL from being empty when " Union " is appended to it below,
        ' which would otherwise produce SQL that starts with Union.
        If dt.Rows.Count = 0 Then Return Nothing

        Dim tSQL As String = "" ' Temp_SQL
        Dim tBook As ERP.Ac_Book
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim BookID As Integer = dt.Rows(i).Item("Ac_Book_ID")
            ' Each book keeps its lines in its own table, named by Ac_Table, and that name is
            ' spliced straight into the SQL as a table name.
            tBook = iBu.Get_Ac_Book_ByID(BookID)
            Dim sSQL As String = ""
            sSQL = "Select Distinct PS_ID " & vbCrLf
            sSQL &= " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & vbCrLf
            sSQL &= " Inner Join " & tBook.Ac_Table & " As AC On Ac.SID=Account_Delivery_Sheet.SID " & vbCrLf
            sSQL &= " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf
            sSQL &= " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & vbCrLf
            sSQL &= " And Ac.Ac_Title_ID In (657,658) "
            If i = 0 Then
                tSQL = sSQL
            Else
                ' Union, rather than Union All, drops PS_IDs that occur in more than one book, so
                ' each version appears once in the list.
                tSQL &= " Union " & vbCrLf & sSQL
            End If
        Next

        ' Add bu_book
        Dim sSQL_BB As String = "Select Distinct PS_ID " & _
            " From Account_Delivery  Inner Join " & iBook.Ac_Table & " As AC On Ac.Delivery_ID=Account_Delivery.Delivery_ID " & vbCrLf & _
            " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf & _
            " And Ac.Ac_Entity=" & OW_CF_ID & vbCrLf

        ' This iBook part joins on Delivery_ID directly and filters only by Ac_Entity, with no
        ' Bu_ID condition.
        tSQL &= " Union " & vbCrLf & sSQL_BB

        ' -- Data List
        Return GetTable("Select PNo.Program_ID, Product.Product_ID, " & _
                            " PNo.Program_Name As 项目, PNo.No, PS_Version.PS_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " & vbCrLf & _
                            " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本,dbo.Get_Product_Version_Latest(Product.Product_ID) As 最新版本 " & _
                            " From (" & tSQL & ") As PS " & vbCrLf & _
                            " Inner Join PS_Version On PS.PS_ID=PS_Version.PS_ID " & vbCrLf & _
                            " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & vbCrLf & _
                            " Left Join dbo.Get_Product_Program_By_CF(" & OW_CF_ID & ") As PNo On PNo.Product_ID=Product.Product_ID " & _
                            " Order By PNo.Program_ID, PNo.No ", True)
    End Function
    ''' <summary>
    ''' Get Delivery_ID -> Date & Qty
    ''' </summary>
    Private Function fgOnWay_dtDelivery() As DataTable
        ' Returns one row per delivery in the range that has at least one sheet for this facility
        ' and business unit. The Distinct subquery stops a delivery with several sheets from
        ' repeating. Rows are ordered by date, then by ID.
        Dim dtD As DataTable = GetTable("Select Account_Delivery.Delivery_ID, Delivery_Date,Account_Delivery.TrackNo, Account_Delivery.Done " & _
                                        " From Account_Delivery " & _
                                        " Inner Join (Select Distinct Account_Delivery.Delivery_ID " & _
                                        " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & _
                                        " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & _
                                        " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & " And Account_Delivery.Bu_ID=" & iBu.ID & " ) As ADx On ADx.Delivery_ID=Account_Delivery.Delivery_ID " & _
                                        " Order By Delivery_Date, Account_Delivery.Delivery_ID ", True)
        Return dtD
    End Function
    ''' <summary>
    ''' Sums the shipped quantity for each delivery and PS version across all the books. In
    ''' btnOnWayQuery_Click this runs only after fgOnWay_Basic_Data has returned rows for the same
    ''' filter, so there is at least one book here.
    ''' </summary>
    Private Function fgOnWay_dtDeliveryAc() As DataTable
        Dim dt As DataTable = GetTable("Select Distinct Account_Delivery_Sheet.Ac_Book_ID " & _
                                       " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & _
                                       " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & _
                                       " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & " And Account_Delivery.Bu_ID=" & iBu.ID, True)
        Dim tSQL As String = "" ' Temp_SQL
        Dim tBook As ERP.Ac_Book
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim BookID As Integer = dt.Rows(i).Item("Ac_Book_ID")
            tBook = iBu.Get_Ac_Book_ByID(BookID)
            Dim sSQL As String = ""
            sSQL = "Select Ac.Ac_Title_ID,Account_Delivery.Delivery_ID, PS_ID, Sum(Ac_Quantity) As Qty " & vbCrLf & _
                   " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & vbCrLf & _
                   " Inner Join " & tBook.Ac_Table & " As AC On Ac.SID=Account_Delivery_Sheet.SID " & vbCrLf & _
                   " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf & _
                   " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & " And Ac.Ac_Title_ID In (657,658) " & _
                   " Group By Account_Delivery.Delivery_ID, PS_ID,Ac.Ac_Title_ID "
            If i = 0 Then
                tSQL = sSQL
            Else
                ' Union All keeps identical rows that come from different books. For example, two
                ' books each giving (D1, PS 7, 657, 10) add up to 20 in the outer sum, whereas
                ' Union would collapse them to 10.
                tSQL &= " Union All " & vbCrLf & sSQL
            End If
        Next

        ' Get Delivery
        Dim dtD As DataTable = GetTable("Select Delivery_ID,PS_ID,Max(Ac_Title_ID) As Ac_Title_ID,Sum(Qty) As Qty From (" & tSQL & ") As D " & _
                                        "Group By Delivery_ID, PS_ID", True)

        Return dtD
    End Function
    ''' <summary>
    ''' Sums the arrived quantity for each delivery and PS version from iBook's table, matched by
    ''' Ac_Entity. Unlike the shipment query, there is no title or business-unit filter.
    ''' </summary>
    Private Function fgOnWay_dtArrive() As DataTable
        Dim sSQL As String = ""

        sSQL = "Select Account_Delivery.Delivery_ID, PS_ID, Sum(Ac_Quantity) As Qty " & _
            " From Account_Delivery " & _
            " Inner Join " & iBook.Ac_Table & " As AC On Ac.Delivery_ID=Account_Delivery.Delivery_ID " & vbCrLf & _
            " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf & _
            " And Ac.Ac_Entity=" & OW_CF_ID & vbCrLf & _
            " Group By Account_Delivery.Delivery_ID, PS_ID "

        ' -- Get PS_ID
        Dim dt As DataTable = GetTable(sSQL, True)


        Return dt
    End Function

#End Region


End Class
