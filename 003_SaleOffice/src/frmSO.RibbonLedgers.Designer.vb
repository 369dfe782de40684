Partial Class frmSO
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSO))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        '
        'rbUpdateAcLeft
        '
        Me.rbUpdateAcLeft.Name = "rbUpdateAcLeft"
        Me.rbUpdateAcLeft.SmallImage = CType(resources.GetObject("rbUpdateAcLeft.SmallImage"), System.Drawing.Image)
        Me.rbUpdateAcLeft.Text = "更正结存"
        '
        'RibbonGroup17
        '
        Me.RibbonGroup17.Items.Add(Me.rbTitleChange_SetOut_2_BackOut)
        Me.RibbonGroup17.Items.Add(Me.rbTitleChange_BackOut_2_SetOut)
        Me.RibbonGroup17.Name = "RibbonGroup17"
        Me.RibbonGroup17.Text = "科目更改"
        '
        'rbTitleChange_SetOut_2_BackOut
        '
        Me.rbTitleChange_SetOut_2_BackOut.Name = "rbTitleChange_SetOut_2_BackOut"
        Me.rbTitleChange_SetOut_2_BackOut.SmallImage = CType(resources.GetObject("rbTitleChange_SetOut_2_BackOut.SmallImage"), System.Drawing.Image)
        Me.rbTitleChange_SetOut_2_BackOut.Text = "配套出库->备品出库"
        '
        'rbTitleChange_BackOut_2_SetOut
        '
        Me.rbTitleChange_BackOut_2_SetOut.Name = "rbTitleChange_BackOut_2_SetOut"
        Me.rbTitleChange_BackOut_2_SetOut.SmallImage = CType(resources.GetObject("rbTitleChange_BackOut_2_SetOut.SmallImage"), System.Drawing.Image)
        Me.rbTitleChange_BackOut_2_SetOut.Text = "备品出库->配套出库"
        '
        'RibbonGroup22
        '
        Me.RibbonGroup22.Items.Add(Me.rbAcQueryOutDateErr)
        Me.RibbonGroup22.Items.Add(Me.rbModifyDate)
        Me.RibbonGroup22.Name = "RibbonGroup22"
        Me.RibbonGroup22.Text = "查询"
        '
        'rbAcQueryOutDateErr
        '
        Me.rbAcQueryOutDateErr.LargeImage = CType(resources.GetObject("rbAcQueryOutDateErr.LargeImage"), System.Drawing.Image)
        Me.rbAcQueryOutDateErr.Name = "rbAcQueryOutDateErr"
        Me.rbAcQueryOutDateErr.SmallImage = CType(resources.GetObject("rbAcQueryOutDateErr.SmallImage"), System.Drawing.Image)
        Me.rbAcQueryOutDateErr.Text = "检索出库日期早于入库日期(跨月)"
        '
        'rbModifyDate
        '
        Me.rbModifyDate.LargeImage = CType(resources.GetObject("rbModifyDate.LargeImage"), System.Drawing.Image)
        Me.rbModifyDate.Name = "rbModifyDate"
        Me.rbModifyDate.SmallImage = CType(resources.GetObject("rbModifyDate.SmallImage"), System.Drawing.Image)
        Me.rbModifyDate.Text = "更正单据时间(限于改错)"
        '
        'rtSale
        '
        Me.rtSale.Groups.Add(Me.RibbonGroup8)
        Me.rtSale.Groups.Add(Me.RibbonGroup10)
        Me.rtSale.Groups.Add(Me.RibbonGroup14)
        Me.rtSale.Groups.Add(Me.RibbonGroup28)
        Me.rtSale.Name = "rtSale"
        Me.rtSale.Text = "客户结算"
        '
        'RibbonGroup8
        '
        Me.RibbonGroup8.Items.Add(Me.rbInputPrice)
        Me.RibbonGroup8.Items.Add(Me.rbcfgSaleValue_Editable)
        Me.RibbonGroup8.Items.Add(Me.rbInputPriceByContract)
        Me.RibbonGroup8.Name = "RibbonGroup8"
        Me.RibbonGroup8.Text = "结算"
        '
        'rbInputPrice
        '
        Me.rbInputPrice.LargeImage = CType(resources.GetObject("rbInputPrice.LargeImage"), System.Drawing.Image)
        Me.rbInputPrice.Name = "rbInputPrice"
        Me.rbInputPrice.SmallImage = CType(resources.GetObject("rbInputPrice.SmallImage"), System.Drawing.Image)
        Me.rbInputPrice.Text = "输入价格和金额"
        '
        'rbcfgSaleValue_Editable
        '
        Me.rbcfgSaleValue_Editable.LargeImage = CType(resources.GetObject("rbcfgSaleValue_Editable.LargeImage"), System.Drawing.Image)
        Me.rbcfgSaleValue_Editable.Name = "rbcfgSaleValue_Editable"
        Me.rbcfgSaleValue_Editable.SmallImage = CType(resources.GetObject("rbcfgSaleValue_Editable.SmallImage"), System.Drawing.Image)
        Me.rbcfgSaleValue_Editable.Text = "销售明细账目可编辑"
        '
        'rbInputPriceByContract
        '
        Me.rbInputPriceByContract.LargeImage = CType(resources.GetObject("rbInputPriceByContract.LargeImage"), System.Drawing.Image)
        Me.rbInputPriceByContract.Name = "rbInputPriceByContract"
        Me.rbInputPriceByContract.SmallImage = CType(resources.GetObject("rbInputPriceByContract.SmallImage"), System.Drawing.Image)
        Me.rbInputPriceByContract.Text = "按合同结算"
        '
        'RibbonGroup10
        '
        Me.RibbonGroup10.Items.Add(Me.rbSaleIni)
        Me.RibbonGroup10.Items.Add(Me.rbSaleTooling)
        Me.RibbonGroup10.Items.Add(Me.rbSaleOtherIn)
        Me.RibbonGroup10.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup10.Items.Add(Me.rbSaleQualityFee)
        Me.RibbonGroup10.Items.Add(Me.rbSaleOtherOut)
        Me.RibbonGroup10.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup10.Items.Add(Me.rbSaleOtherCopy)
        Me.RibbonGroup10.Items.Add(Me.rbSaleOtherModify)
        Me.RibbonGroup10.Items.Add(Me.rbSaleOtherDelete)
        Me.RibbonGroup10.Name = "RibbonGroup10"
        Me.RibbonGroup10.Text = "其它款项"
        '
        'rbSaleIni
        '
        Me.rbSaleIni.LargeImage = CType(resources.GetObject("rbSaleIni.LargeImage"), System.Drawing.Image)
        Me.rbSaleIni.Name = "rbSaleIni"
        Me.rbSaleIni.SmallImage = CType(resources.GetObject("rbSaleIni.SmallImage"), System.Drawing.Image)
        Me.rbSaleIni.Text = "未结算销售款调整"
        '
        'rbSaleTooling
        '
        Me.rbSaleTooling.LargeImage = CType(resources.GetObject("rbSaleTooling.LargeImage"), System.Drawing.Image)
        Me.rbSaleTooling.Name = "rbSaleTooling"
        Me.rbSaleTooling.SmallImage = CType(resources.GetObject("rbSaleTooling.SmallImage"), System.Drawing.Image)
        Me.rbSaleTooling.Text = "模具费"
        '
        'rbSaleOtherIn
        '
        Me.rbSaleOtherIn.LargeImage = CType(resources.GetObject("rbSaleOtherIn.LargeImage"), System.Drawing.Image)
        Me.rbSaleOtherIn.Name = "rbSaleOtherIn"
        Me.rbSaleOtherIn.SmallImage = CType(resources.GetObject("rbSaleOtherIn.SmallImage"), System.Drawing.Image)
        Me.rbSaleOtherIn.Text = "其它应收账款"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rbSaleQualityFee
        '
        Me.rbSaleQualityFee.LargeImage = CType(resources.GetObject("rbSaleQualityFee.LargeImage"), System.Drawing.Image)
        Me.rbSaleQualityFee.Name = "rbSaleQualityFee"
        Me.rbSaleQualityFee.SmallImage = CType(resources.GetObject("rbSaleQualityFee.SmallImage"), System.Drawing.Image)
        Me.rbSaleQualityFee.Text = "质量罚金"
        '
        'rbSaleOtherOut
        '
        Me.rbSaleOtherOut.LargeImage = CType(resources.GetObject("rbSaleOtherOut.LargeImage"), System.Drawing.Image)
        Me.rbSaleOtherOut.Name = "rbSaleOtherOut"
        Me.rbSaleOtherOut.SmallImage = CType(resources.GetObject("rbSaleOtherOut.SmallImage"), System.Drawing.Image)
        Me.rbSaleOtherOut.Text = "客户对我方其它扣款"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbSaleOtherCopy
        '
        Me.rbSaleOtherCopy.LargeImage = CType(resources.GetObject("rbSaleOtherCopy.LargeImage"), System.Drawing.Image)
        Me.rbSaleOtherCopy.Name = "rbSaleOtherCopy"
        Me.rbSaleOtherCopy.SmallImage = CType(resources.GetObject("rbSaleOtherCopy.SmallImage"), System.Drawing.Image)
        Me.rbSaleOtherCopy.Text = "复制销售发生项"
        '
        'rbSaleOtherModify
        '
        Me.rbSaleOtherModify.LargeImage = CType(resources.GetObject("rbSaleOtherModify.LargeImage"), System.Drawing.Image)
        Me.rbSaleOtherModify.Name = "rbSaleOtherModify"
        Me.rbSaleOtherModify.SmallImage = CType(resources.GetObject("rbSaleOtherModify.SmallImage"), System.Drawing.Image)
        Me.rbSaleOtherModify.Text = "其它款项修改"
        '
        'rbSaleOtherDelete
        '
        Me.rbSaleOtherDelete.LargeImage = CType(resources.GetObject("rbSaleOtherDelete.LargeImage"), System.Drawing.Image)
        Me.rbSaleOtherDelete.Name = "rbSaleOtherDelete"
        Me.rbSaleOtherDelete.SmallImage = CType(resources.GetObject("rbSaleOtherDelete.SmallImage"), System.Drawing.Image)
        Me.rbSaleOtherDelete.Text = "其它款项删除"
        '
        'RibbonGroup14
        '
        Me.RibbonGroup14.Items.Add(Me.rbNewInvoice)
        Me.RibbonGroup14.Items.Add(Me.rbUpdateInvoice)
        Me.RibbonGroup14.Items.Add(Me.rbDeleteInvoice)
        Me.RibbonGroup14.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup14.Items.Add(Me.rbInvoiceQueryDue)
        Me.RibbonGroup14.Items.Add(Me.RibbonSeparator11)
        Me.RibbonGroup14.Items.Add(Me.rbQueryInvoiceDateErr)
        Me.RibbonGroup14.Name = "RibbonGroup14"
        Me.RibbonGroup14.Text = "发票"
        '
        'rbNewInvoice
        '
        Me.rbNewInvoice.LargeImage = CType(resources.GetObject("rbNewInvoice.LargeImage"), System.Drawing.Image)
        Me.rbNewInvoice.Name = "rbNewInvoice"
        Me.rbNewInvoice.SmallImage = CType(resources.GetObject("rbNewInvoice.SmallImage"), System.Drawing.Image)
        Me.rbNewInvoice.Text = "新的发票"
        '
        'rbUpdateInvoice
        '
        Me.rbUpdateInvoice.LargeImage = CType(resources.GetObject("rbUpdateInvoice.LargeImage"), System.Drawing.Image)
        Me.rbUpdateInvoice.Name = "rbUpdateInvoice"
        Me.rbUpdateInvoice.SmallImage = CType(resources.GetObject("rbUpdateInvoice.SmallImage"), System.Drawing.Image)
        Me.rbUpdateInvoice.Text = "修改发票"
        '
        'rbDeleteInvoice
        '
        Me.rbDeleteInvoice.LargeImage = CType(resources.GetObject("rbDeleteInvoice.LargeImage"), System.Drawing.Image)
        Me.rbDeleteInvoice.Name = "rbDeleteInvoice"
        Me.rbDeleteInvoice.SmallImage = CType(resources.GetObject("rbDeleteInvoice.SmallImage"), System.Drawing.Image)
        Me.rbDeleteInvoice.Text = "删除发票"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'rbInvoiceQueryDue
        '
        Me.rbInvoiceQueryDue.LargeImage = CType(resources.GetObject("rbInvoiceQueryDue.LargeImage"), System.Drawing.Image)
        Me.rbInvoiceQueryDue.Name = "rbInvoiceQueryDue"
        Me.rbInvoiceQueryDue.SmallImage = CType(resources.GetObject("rbInvoiceQueryDue.SmallImage"), System.Drawing.Image)
        Me.rbInvoiceQueryDue.Text = "查询过期仍未支付的发票"
        '
        'RibbonSeparator11
        '
        Me.RibbonSeparator11.Name = "RibbonSeparator11"
        '
        'rbQueryInvoiceDateErr
        '
        Me.rbQueryInvoiceDateErr.LargeImage = CType(resources.GetObject("rbQueryInvoiceDateErr.LargeImage"), System.Drawing.Image)
        Me.rbQueryInvoiceDateErr.Name = "rbQueryInvoiceDateErr"
        Me.rbQueryInvoiceDateErr.SmallImage = CType(resources.GetObject("rbQueryInvoiceDateErr.SmallImage"), System.Drawing.Image)
        Me.rbQueryInvoiceDateErr.Text = "查询发票-发票日期早于销售"
        '
        'RibbonGroup28
        '
        Me.RibbonGroup28.Items.Add(Me.rbRefreshInvoicedQty)
        Me.RibbonGroup28.Items.Add(Me.rbSV_Invoice)
        Me.RibbonGroup28.Name = "RibbonGroup28"
        Me.RibbonGroup28.Text = "工具"
        '
        'rbRefreshInvoicedQty
        '
        Me.rbRefreshInvoicedQty.LargeImage = CType(resources.GetObject("rbRefreshInvoicedQty.LargeImage"), System.Drawing.Image)
        Me.rbRefreshInvoicedQty.Name = "rbRefreshInvoicedQty"
        Me.rbRefreshInvoicedQty.SmallImage = CType(resources.GetObject("rbRefreshInvoicedQty.SmallImage"), System.Drawing.Image)
        Me.rbRefreshInvoicedQty.Text = "刷新销售的已开票数量"
        '
        'rbSV_Invoice
        '
        Me.rbSV_Invoice.LargeImage = CType(resources.GetObject("rbSV_Invoice.LargeImage"), System.Drawing.Image)
        Me.rbSV_Invoice.Name = "rbSV_Invoice"
        Me.rbSV_Invoice.SmallImage = CType(resources.GetObject("rbSV_Invoice.SmallImage"), System.Drawing.Image)
        Me.rbSV_Invoice.Text = "查询单笔销售的开票明细"
        '
        'rtReport
        '
        Me.rtReport.Groups.Add(Me.RibbonGroup9)
        Me.rtReport.Groups.Add(Me.RibbonGroup27)
        Me.rtReport.Name = "rtReport"
        Me.rtReport.Text = "销售报表"
        '
        'RibbonGroup9
        '
        Me.RibbonGroup9.Items.Add(Me.dpReport)
        Me.RibbonGroup9.Items.Add(Me.rbPreMonth)
        Me.RibbonGroup9.Items.Add(Me.rbNextMonth)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator7)
        Me.RibbonGroup9.Items.Add(Me.rbStat)
        Me.RibbonGroup9.Items.Add(Me.rbStat_CU_Group)
        Me.RibbonGroup9.Items.Add(Me.rbMergeManySHB)
        Me.RibbonGroup9.Items.Add(Me.rbMergeManySHB_Cu)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator8)
        Me.RibbonGroup9.Items.Add(Me.rbExportExcel)
        Me.RibbonGroup9.Items.Add(Me.rbExportExcelWan)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup9.Items.Add(Me.rbMR_ByProduct)
        Me.RibbonGroup9.Items.Add(Me.RibbonSeparator6)
        Me.RibbonGroup9.Items.Add(Me.rbCheckReportWithDetailSum)
        Me.RibbonGroup9.Items.Add(Me.rbCheckReportWithDetailSumStop)
        Me.RibbonGroup9.Name = "RibbonGroup9"
        Me.RibbonGroup9.Text = "报表"
        '
        'dpReport
        '
        Me.dpReport.Format = "yyyy-MM"
        Me.dpReport.Label = "指定月份"
        Me.dpReport.Name = "dpReport"
        Me.dpReport.TextAreaWidth = 80
        '
        'rbPreMonth
        '
        Me.rbPreMonth.LargeImage = CType(resources.GetObject("rbPreMonth.LargeImage"), System.Drawing.Image)
        Me.rbPreMonth.Name = "rbPreMonth"
        Me.rbPreMonth.SmallImage = CType(resources.GetObject("rbPreMonth.SmallImage"), System.Drawing.Image)
        Me.rbPreMonth.Text = "上一个月"
        '
        'rbNextMonth
        '
        Me.rbNextMonth.LargeImage = CType(resources.GetObject("rbNextMonth.LargeImage"), System.Drawing.Image)
        Me.rbNextMonth.Name = "rbNextMonth"
        Me.rbNextMonth.SmallImage = CType(resources.GetObject("rbNextMonth.SmallImage"), System.Drawing.Image)
        Me.rbNextMonth.Text = "下一个月"
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'rbStat
        '
        Me.rbStat.LargeImage = CType(resources.GetObject("rbStat.LargeImage"), System.Drawing.Image)
        Me.rbStat.Name = "rbStat"
        Me.rbStat.SmallImage = CType(resources.GetObject("rbStat.SmallImage"), System.Drawing.Image)
        Me.rbStat.Text = "统计报表客户公司"
        '
        'rbStat_CU_Group
        '
        Me.rbStat_CU_Group.Enabled = False
        Me.rbStat_CU_Group.LargeImage = CType(resources.GetObject("rbStat_CU_Group.LargeImage"), System.Drawing.Image)
        Me.rbStat_CU_Group.Name = "rbStat_CU_Group"
        Me.rbStat_CU_Group.SmallImage = CType(resources.GetObject("rbStat_CU_Group.SmallImage"), System.Drawing.Image)
        Me.rbStat_CU_Group.Text = "统计报表客户集团"
        '
        'rbMergeManySHB
        '
        Me.rbMergeManySHB.LargeImage = CType(resources.GetObject("rbMergeManySHB.LargeImage"), System.Drawing.Image)
        Me.rbMergeManySHB.Name = "rbMergeManySHB"
        Me.rbMergeManySHB.SmallImage = CType(resources.GetObject("rbMergeManySHB.SmallImage"), System.Drawing.Image)
        Me.rbMergeManySHB.Text = "合并生产主体"
        '
        'rbMergeManySHB_Cu
        '
        Me.rbMergeManySHB_Cu.Enabled = False
        Me.rbMergeManySHB_Cu.LargeImage = CType(resources.GetObject("rbMergeManySHB_Cu.LargeImage"), System.Drawing.Image)
        Me.rbMergeManySHB_Cu.Name = "rbMergeManySHB_Cu"
        Me.rbMergeManySHB_Cu.SmallImage = CType(resources.GetObject("rbMergeManySHB_Cu.SmallImage"), System.Drawing.Image)
        Me.rbMergeManySHB_Cu.Text = "合并生产主体 合并客户"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        'rbExportExcel
        '
        Me.rbExportExcel.LargeImage = CType(resources.GetObject("rbExportExcel.LargeImage"), System.Drawing.Image)
        Me.rbExportExcel.Name = "rbExportExcel"
        Me.rbExportExcel.SmallImage = CType(resources.GetObject("rbExportExcel.SmallImage"), System.Drawing.Image)
        Me.rbExportExcel.Text = "导出Excel"
        '
        'rbExportExcelWan
        '
        Me.rbExportExcelWan.LargeImage = CType(resources.GetObject("rbExportExcelWan.LargeImage"), System.Drawing.Image)
        Me.rbExportExcelWan.Name = "rbExportExcelWan"
        Me.rbExportExcelWan.SmallImage = CType(resources.GetObject("rbExportExcelWan.SmallImage"), System.Drawing.Image)
        Me.rbExportExcelWan.Text = "导出Excel(万元)"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'rbMR_ByProduct
        '
        Me.rbMR_ByProduct.LargeImage = CType(resources.GetObject("rbMR_ByProduct.LargeImage"), System.Drawing.Image)
        Me.rbMR_ByProduct.Name = "rbMR_ByProduct"
        Me.rbMR_ByProduct.SmallImage = CType(resources.GetObject("rbMR_ByProduct.SmallImage"), System.Drawing.Image)
        Me.rbMR_ByProduct.Text = "按产品统计"
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'rbCheckReportWithDetailSum
        '
        Me.rbCheckReportWithDetailSum.LargeImage = CType(resources.GetObject("rbCheckReportWithDetailSum.LargeImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSum.Name = "rbCheckReportWithDetailSum"
        Me.rbCheckReportWithDetailSum.SmallImage = CType(resources.GetObject("rbCheckReportWithDetailSum.SmallImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSum.Text = "报表与明细核对"
        '
        'rbCheckReportWithDetailSumStop
        '
        Me.rbCheckReportWithDetailSumStop.LargeImage = CType(resources.GetObject("rbCheckReportWithDetailSumStop.LargeImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSumStop.Name = "rbCheckReportWithDetailSumStop"
        Me.rbCheckReportWithDetailSumStop.SmallImage = CType(resources.GetObject("rbCheckReportWithDetailSumStop.SmallImage"), System.Drawing.Image)
        Me.rbCheckReportWithDetailSumStop.Text = "停止核对"
        '
        'RibbonGroup27
        '
        Me.RibbonGroup27.Items.Add(Me.rbNewSaleReport)
        Me.RibbonGroup27.Items.Add(Me.rbSR_WA_Bus)
        Me.RibbonGroup27.Items.Add(Me.rbSR_Company)
        Me.RibbonGroup27.Items.Add(Me.rbSR_Companys)
        Me.RibbonGroup27.Name = "RibbonGroup27"
        Me.RibbonGroup27.Text = "新报表"
        '
        'rbNewSaleReport
        '
        Me.rbNewSaleReport.LargeImage = CType(resources.GetObject("rbNewSaleReport.LargeImage"), System.Drawing.Image)
        Me.rbNewSaleReport.Name = "rbNewSaleReport"
        Me.rbNewSaleReport.SmallImage = CType(resources.GetObject("rbNewSaleReport.SmallImage"), System.Drawing.Image)
        Me.rbNewSaleReport.Text = "本外库单业务报表"
        '
        'rbSR_WA_Bus
        '
        Me.rbSR_WA_Bus.LargeImage = CType(resources.GetObject("rbSR_WA_Bus.LargeImage"), System.Drawing.Image)
        Me.rbSR_WA_Bus.Name = "rbSR_WA_Bus"
        Me.rbSR_WA_Bus.SmallImage = CType(resources.GetObject("rbSR_WA_Bus.SmallImage"), System.Drawing.Image)
        Me.rbSR_WA_Bus.Text = "本外库多个业务账本合并"
        '
        'rbSR_Company
        '
        Me.rbSR_Company.Enabled = False
        Me.rbSR_Company.LargeImage = CType(resources.GetObject("rbSR_Company.LargeImage"), System.Drawing.Image)
        Me.rbSR_Company.Name = "rbSR_Company"
        Me.rbSR_Company.SmallImage = CType(resources.GetObject("rbSR_Company.SmallImage"), System.Drawing.Image)
        Me.rbSR_Company.Text = "公司报表"
        '
        'rbSR_Companys
        '
        Me.rbSR_Companys.Enabled = False
        Me.rbSR_Companys.LargeImage = CType(resources.GetObject("rbSR_Companys.LargeImage"), System.Drawing.Image)
        Me.rbSR_Companys.Name = "rbSR_Companys"
        Me.rbSR_Companys.SmallImage = CType(resources.GetObject("rbSR_Companys.SmallImage"), System.Drawing.Image)
        Me.rbSR_Companys.Text = "多公司合并报表"
        '
        'rtInvTooMuch
        '
        Me.rtInvTooMuch.Groups.Add(Me.RibbonGroup25)
        Me.rtInvTooMuch.Name = "rtInvTooMuch"
        Me.rtInvTooMuch.Text = "库存超标报表"
        '
        'RibbonGroup25
        '
        Me.RibbonGroup25.Items.Add(Me.dpInvTM)
        Me.RibbonGroup25.Items.Add(Me.rbPreMonthInvTM)
        Me.RibbonGroup25.Items.Add(Me.rbNextMonthInvTM)
        Me.RibbonGroup25.Items.Add(Me.RibbonSeparator9)
        Me.RibbonGroup25.Items.Add(Me.rbInvTM)
        Me.RibbonGroup25.Items.Add(Me.rbInvTM_Combine)
        Me.RibbonGroup25.Items.Add(Me.RibbonSeparator10)
        Me.RibbonGroup25.Items.Add(Me.rbExportExcelInvTM)
        Me.RibbonGroup25.Name = "RibbonGroup25"
        Me.RibbonGroup25.Text = "库存超标报表"
        '
        'dpInvTM
        '
        Me.dpInvTM.Format = "yyyy-MM"
        Me.dpInvTM.Label = "指定月份"
        Me.dpInvTM.Name = "dpInvTM"
        Me.dpInvTM.TextAreaWidth = 80
        '
        'rbPreMonthInvTM
        '
        Me.rbPreMonthInvTM.LargeImage = CType(resources.GetObject("rbPreMonthInvTM.LargeImage"), System.Drawing.Image)
        Me.rbPreMonthInvTM.Name = "rbPreMonthInvTM"
        Me.rbPreMonthInvTM.SmallImage = CType(resources.GetObject("rbPreMonthInvTM.SmallImage"), System.Drawing.Image)
        Me.rbPreMonthInvTM.Text = "上一个月"
        '
        'rbNextMonthInvTM
        '
        Me.rbNextMonthInvTM.LargeImage = CType(resources.GetObject("rbNextMonthInvTM.LargeImage"), System.Drawing.Image)
        Me.rbNextMonthInvTM.Name = "rbNextMonthInvTM"
        Me.rbNextMonthInvTM.SmallImage = CType(resources.GetObject("rbNextMonthInvTM.SmallImage"), System.Drawing.Image)
        Me.rbNextMonthInvTM.Text = "下一个月"
        '
        'RibbonSeparator9
        '
        Me.RibbonSeparator9.Name = "RibbonSeparator9"
        '
        'rbInvTM
        '
        Me.rbInvTM.LargeImage = CType(resources.GetObject("rbInvTM.LargeImage"), System.Drawing.Image)
        Me.rbInvTM.Name = "rbInvTM"
        Me.rbInvTM.SmallImage = CType(resources.GetObject("rbInvTM.SmallImage"), System.Drawing.Image)
        Me.rbInvTM.Text = "统计库存超标报表"
        '
        'rbInvTM_Combine
        '
        Me.rbInvTM_Combine.LargeImage = CType(resources.GetObject("rbInvTM_Combine.LargeImage"), System.Drawing.Image)
        Me.rbInvTM_Combine.Name = "rbInvTM_Combine"
        Me.rbInvTM_Combine.SmallImage = CType(resources.GetObject("rbInvTM_Combine.SmallImage"), System.Drawing.Image)
        Me.rbInvTM_Combine.Text = "统计库存超标报表(合并)"
        '
        'RibbonSeparator10
        '
        Me.RibbonSeparator10.Name = "RibbonSeparator10"
        '
        'rbExportExcelInvTM
        '
        Me.rbExportExcelInvTM.LargeImage = CType(resources.GetObject("rbExportExcelInvTM.LargeImage"), System.Drawing.Image)
        Me.rbExportExcelInvTM.Name = "rbExportExcelInvTM"
        Me.rbExportExcelInvTM.SmallImage = CType(resources.GetObject("rbExportExcelInvTM.SmallImage"), System.Drawing.Image)
        Me.rbExportExcelInvTM.Text = "导出Excel"
        '
        'rtSOPlan
        '
        Me.rtSOPlan.Groups.Add(Me.RibbonGroup18)
        Me.rtSOPlan.Groups.Add(Me.RibbonGroup19)
        Me.rtSOPlan.Groups.Add(Me.RibbonGroup20)
        Me.rtSOPlan.Name = "rtSOPlan"
        Me.rtSOPlan.Text = "公司要货计划"
        '
        'RibbonGroup18
        '
        Me.RibbonGroup18.Items.Add(Me.dpSOPlan_Month)
        Me.RibbonGroup18.Items.Add(Me.rbSOPlan_NewMonth)
        Me.RibbonGroup18.Items.Add(Me.rbSOPlan_ToDelete)
        Me.RibbonGroup18.Name = "RibbonGroup18"
        Me.RibbonGroup18.Text = "驻外要货计划编制"
        '
        'dpSOPlan_Month
        '
        Me.dpSOPlan_Month.Format = "yyyy-MM"
        Me.dpSOPlan_Month.Label = "指定计划月份"
        Me.dpSOPlan_Month.Name = "dpSOPlan_Month"
        Me.dpSOPlan_Month.TextAreaWidth = 80
        '
        'rbSOPlan_NewMonth
        '
        Me.rbSOPlan_NewMonth.LargeImage = CType(resources.GetObject("rbSOPlan_NewMonth.LargeImage"), System.Drawing.Image)
        Me.rbSOPlan_NewMonth.Name = "rbSOPlan_NewMonth"
        Me.rbSOPlan_NewMonth.SmallImage = CType(resources.GetObject("rbSOPlan_NewMonth.SmallImage"), System.Drawing.Image)
        Me.rbSOPlan_NewMonth.Text = "生成/加载计划"
        '
        'rbSOPlan_ToDelete
        '
        Me.rbSOPlan_ToDelete.LargeImage = CType(resources.GetObject("rbSOPlan_ToDelete.LargeImage"), System.Drawing.Image)
        Me.rbSOPlan_ToDelete.Name = "rbSOPlan_ToDelete"
        Me.rbSOPlan_ToDelete.SmallImage = CType(resources.GetObject("rbSOPlan_ToDelete.SmallImage"), System.Drawing.Image)
        Me.rbSOPlan_ToDelete.Text = "删除计划"
        '
        'RibbonGroup19
        '
        Me.RibbonGroup19.Items.Add(Me.rbSOPlan_InsertProduct)
        Me.RibbonGroup19.Items.Add(Me.rbSOPlan_RemoveProduct)
        Me.RibbonGroup19.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroup19.Items.Add(Me.rbSOPlan_Recal)
        Me.RibbonGroup19.Name = "RibbonGroup19"
        Me.RibbonGroup19.Text = "计划产品编辑"
        '
        'rbSOPlan_InsertProduct
        '
        Me.rbSOPlan_InsertProduct.LargeImage = CType(resources.GetObject("rbSOPlan_InsertProduct.LargeImage"), System.Drawing.Image)
        Me.rbSOPlan_InsertProduct.Name = "rbSOPlan_InsertProduct"
        Me.rbSOPlan_InsertProduct.SmallImage = CType(resources.GetObject("rbSOPlan_InsertProduct.SmallImage"), System.Drawing.Image)
        Me.rbSOPlan_InsertProduct.Text = "插入其它产品"
        '
        'rbSOPlan_RemoveProduct
        '
        Me.rbSOPlan_RemoveProduct.LargeImage = CType(resources.GetObject("rbSOPlan_RemoveProduct.LargeImage"), System.Drawing.Image)
        Me.rbSOPlan_RemoveProduct.Name = "rbSOPlan_RemoveProduct"
        Me.rbSOPlan_RemoveProduct.SmallImage = CType(resources.GetObject("rbSOPlan_RemoveProduct.SmallImage"), System.Drawing.Image)
        Me.rbSOPlan_RemoveProduct.Text = "移除产品"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'rbSOPlan_Recal
        '
        Me.rbSOPlan_Recal.LargeImage = CType(resources.GetObject("rbSOPlan_Recal.LargeImage"), System.Drawing.Image)
        Me.rbSOPlan_Recal.Name = "rbSOPlan_Recal"
        Me.rbSOPlan_Recal.SmallImage = CType(resources.GetObject("rbSOPlan_Recal.SmallImage"), System.Drawing.Image)
        Me.rbSOPlan_Recal.Text = "重算统计列"
        '
        'RibbonGroup20
        '
        Me.RibbonGroup20.Items.Add(Me.rbSOPlan_Release)
        Me.RibbonGroup20.Items.Add(Me.rbSOPlan_RevokeRelease)
        Me.RibbonGroup20.Name = "RibbonGroup20"
        Me.RibbonGroup20.Text = "计划发布"
        '
        'rbSOPlan_Release
        '
        Me.rbSOPlan_Release.LargeImage = CType(resources.GetObject("rbSOPlan_Release.LargeImage"), System.Drawing.Image)
        Me.rbSOPlan_Release.Name = "rbSOPlan_Release"
        Me.rbSOPlan_Release.SmallImage = CType(resources.GetObject("rbSOPlan_Release.SmallImage"), System.Drawing.Image)
        Me.rbSOPlan_Release.Text = "发布计划"
        '
        'rbSOPlan_RevokeRelease
        '
        Me.rbSOPlan_RevokeRelease.LargeImage = CType(resources.GetObject("rbSOPlan_RevokeRelease.LargeImage"), System.Drawing.Image)
        Me.rbSOPlan_RevokeRelease.Name = "rbSOPlan_RevokeRelease"
        Me.rbSOPlan_RevokeRelease.SmallImage = CType(resources.GetObject("rbSOPlan_RevokeRelease.SmallImage"), System.Drawing.Image)
        Me.rbSOPlan_RevokeRelease.Text = "撤销发布"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup21)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "客户日需求"
        '
        'RibbonGroup21
        '
        Me.RibbonGroup21.Name = "RibbonGroup21"
        Me.RibbonGroup21.Text = "分组"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'tssStatusBar
        '
        Me.tssStatusBar.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssRole)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssServer)
        Me.tssStatusBar.LeftPaneItems.Add(Me.lblSum)
        Me.tssStatusBar.LeftPaneItems.Add(Me.tssCompareShowInfo)
        Me.tssStatusBar.Location = New System.Drawing.Point(0, 707)
        Me.tssStatusBar.Name = "tssStatusBar"
        Me.tssStatusBar.RightPaneItems.Add(Me.tssCompany)
        Me.tssStatusBar.Size = New System.Drawing.Size(1276, 23)
        '
        'tssRole
        '
        Me.tssRole.Name = "tssRole"
        Me.tssRole.Text = "标签"
        '
        'tssServer
        '
        Me.tssServer.Name = "tssServer"
        Me.tssServer.Text = "标签"
        '
        'lblSum
        '
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Text = "标签"
        '
        'tssCompareShowInfo
        '
        Me.tssCompareShowInfo.Name = "tssCompareShowInfo"
        Me.tssCompareShowInfo.Text = "标签"
        '
        'tssCompany
        '
        Me.tssCompany.Name = "tssCompany"
        Me.tssCompany.Text = "标签"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblAc_Book)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1276, 30)
        Me.Panel1.TabIndex = 3
        '
        'lblAc_Book
        '
        Me.lblAc_Book.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblAc_Book.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAc_Book.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblAc_Book.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblAc_Book.Location = New System.Drawing.Point(0, 0)
        Me.lblAc_Book.Name = "lblAc_Book"
        Me.lblAc_Book.Size = New System.Drawing.Size(1276, 30)
        Me.lblAc_Book.TabIndex = 0
        Me.lblAc_Book.Text = "Label1"
        Me.lblAc_Book.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cdtSO
        '
        Me.cdtSO.Controls.Add(Me.tpAc)
        Me.cdtSO.Controls.Add(Me.tpNGAc)
        Me.cdtSO.Controls.Add(Me.tpInv)
        Me.cdtSO.Controls.Add(Me.tpPro)
        Me.cdtSO.Controls.Add(Me.tpCustomerTakeTemplate)
        Me.cdtSO.Controls.Add(Me.tpDelivery)
        Me.cdtSO.Controls.Add(Me.tpOnWay)
        Me.cdtSO.Controls.Add(Me.tpCheckSHB)
        Me.cdtSO.Controls.Add(Me.tpFastOut)
        Me.cdtSO.Controls.Add(Me.tpChart)
        Me.cdtSO.Controls.Add(Me.tpCheckCustomer)
        Me.cdtSO.Controls.Add(Me.tpReport)
        Me.cdtSO.Controls.Add(Me.tpSOPlan)
        Me.cdtSO.Controls.Add(Me.tpCustomerNeed)
        Me.cdtSO.Controls.Add(Me.tpInvTooMuch)
        Me.cdtSO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdtSO.Location = New System.Drawing.Point(0, 185)
        Me.cdtSO.Name = "cdtSO"
        Me.cdtSO.SelectedIndex = 0
        Me.cdtSO.Size = New System.Drawing.Size(1276, 522)
        Me.cdtSO.TabIndex = 5
        '
        'tpAc
        '
        Me.tpAc.Controls.Add(Me.scAc)
        Me.tpAc.Location = New System.Drawing.Point(4, 22)
        Me.tpAc.Name = "tpAc"
        Me.tpAc.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAc.Size = New System.Drawing.Size(1268, 496)
        Me.tpAc.TabIndex = 0
        Me.tpAc.Text = "合格实物日记帐"
        Me.tpAc.UseVisualStyleBackColor = True
        '
        'scAc
        '
        Me.scAc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scAc.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scAc.IsSplitterFixed = True
        Me.scAc.Location = New System.Drawing.Point(3, 3)
        Me.scAc.Name = "scAc"
        Me.scAc.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scAc.Panel1
        '
        Me.scAc.Panel1.Controls.Add(Me.cbCopyHeader)
        Me.scAc.Panel1.Controls.Add(Me.btnRecent50)
        Me.scAc.Panel1.Controls.Add(Me.Label24)
        Me.scAc.Panel1.Controls.Add(Me.cboAccount_Date)
        Me.scAc.Panel1.Controls.Add(Me.cboAc_Filter)
        Me.scAc.Panel1.Controls.Add(Me.Label2)
        Me.scAc.Panel1.Controls.Add(Me.btnAc_Filter)
        Me.scAc.Panel1.Controls.Add(Me.lblAcInfo)
        '
        'scAc.Panel2
        '
        Me.scAc.Panel2.Controls.Add(Me.fgAc)
        Me.scAc.Size = New System.Drawing.Size(1262, 490)
        Me.scAc.SplitterDistance = 44
        Me.scAc.TabIndex = 1
        '
        'cbCopyHeader
        '
        Me.cbCopyHeader.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbCopyHeader.AutoSize = True
        Me.cbCopyHeader.Location = New System.Drawing.Point(418, 16)
        Me.cbCopyHeader.Name = "cbCopyHeader"
        Me.cbCopyHeader.Size = New System.Drawing.Size(84, 16)
        Me.cbCopyHeader.TabIndex = 27
        Me.cbCopyHeader.Text = "复制带列头"
        Me.cbCopyHeader.UseVisualStyleBackColor = True
        '
        'btnRecent50
        '
        Me.btnRecent50.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRecent50.Location = New System.Drawing.Point(1156, 12)
        Me.btnRecent50.Name = "btnRecent50"
        Me.btnRecent50.Size = New System.Drawing.Size(106, 23)
        Me.btnRecent50.TabIndex = 26
        Me.btnRecent50.Text = "查询最近50笔"
        Me.btnRecent50.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(574, 17)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(29, 12)
        Me.Label24.TabIndex = 25
        Me.Label24.Text = "日期"
        '
        'cboAccount_Date
        '
        Me.cboAccount_Date.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAccount_Date.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAccount_Date.FormattingEnabled = True
        Me.cboAccount_Date.Items.AddRange(New Object() {"不限", "今日", "本周", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboAccount_Date.Location = New System.Drawing.Point(606, 14)
        Me.cboAccount_Date.Name = "cboAccount_Date"
        Me.cboAccount_Date.Size = New System.Drawing.Size(138, 20)
        Me.cboAccount_Date.TabIndex = 24
        '
        'cboAc_Filter
        '
        Me.cboAc_Filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAc_Filter.FormattingEnabled = True
        Me.cboAc_Filter.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cboAc_Filter.Location = New System.Drawing.Point(838, 14)
        Me.cboAc_Filter.Name = "cboAc_Filter"
        Me.cboAc_Filter.Size = New System.Drawing.Size(226, 20)
        Me.cboAc_Filter.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(767, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "查询关键字"
        '
        'btnAc_Filter
        '
        Me.btnAc_Filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAc_Filter.Location = New System.Drawing.Point(1070, 12)
        Me.btnAc_Filter.Name = "btnAc_Filter"
        Me.btnAc_Filter.Size = New System.Drawing.Size(75, 23)
        Me.btnAc_Filter.TabIndex = 22
        Me.btnAc_Filter.Text = "查询"
        Me.btnAc_Filter.UseVisualStyleBackColor = True
        '
        'lblAcInfo
        '
        Me.lblAcInfo.AutoSize = True
        Me.lblAcInfo.Location = New System.Drawing.Point(10, 17)
        Me.lblAcInfo.Name = "lblAcInfo"
        Me.lblAcInfo.Size = New System.Drawing.Size(17, 12)
        Me.lblAcInfo.TabIndex = 17
        Me.lblAcInfo.Text = "帐"
        '
        'fgAc
        '
        Me.fgAc.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgAc.AllowEditing = False
        Me.fgAc.AllowFiltering = True
        Me.fgAc.AutoClipboard = True
        Me.fgAc.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgAc.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgAc.ContextMenuStrip = Me.cmAcHeader
        Me.fgAc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgAc.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgAc.Location = New System.Drawing.Point(0, 0)
        Me.fgAc.Name = "fgAc"
        Me.fgAc.Rows.DefaultSize = 20
        Me.fgAc.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.fgAc.Size = New System.Drawing.Size(1262, 442)
        Me.fgAc.StyleInfo = resources.GetString("fgAc.StyleInfo")
        Me.fgAc.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.fgAc.TabIndex = 0
        Me.fgAc.Tree.Indent = 18
        '
        'cmAcHeader
        '
        Me.cmAcHeader.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.cmAcHeader.Name = "cmAcHeader"
        Me.cmAcHeader.Size = New System.Drawing.Size(61, 4)
        '
        'tpNGAc
        '
        Me.tpNGAc.Controls.Add(Me.scAcNG)
        Me.tpNGAc.Location = New System.Drawing.Point(4, 22)
        Me.tpNGAc.Name = "tpNGAc"
        Me.tpNGAc.Padding = New System.Windows.Forms.Padding(3)
        Me.tpNGAc.Size = New System.Drawing.Size(1268, 497)
        Me.tpNGAc.TabIndex = 1
        Me.tpNGAc.Text = "不合格品日记帐"
        Me.tpNGAc.UseVisualStyleBackColor = True
        '
        'scAcNG
        '
        Me.scAcNG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scAcNG.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scAcNG.IsSplitterFixed = True
        Me.scAcNG.Location = New System.Drawing.Point(3, 3)
        Me.scAcNG.Name = "scAcNG"
        Me.scAcNG.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scAcNG.Panel1
        '
        Me.scAcNG.Panel1.Controls.Add(Me.Label3)
        Me.scAcNG.Panel1.Controls.Add(Me.cboAccount_Date_NG)
        Me.scAcNG.Panel1.Controls.Add(Me.cboAcNG_Filter)
        Me.scAcNG.Panel1.Controls.Add(Me.Label4)
        Me.scAcNG.Panel1.Controls.Add(Me.btnAcNG_Filter)
        Me.scAcNG.Panel1.Controls.Add(Me.lblAcNGInfo)
        '
        'scAcNG.Panel2
        '
        Me.scAcNG.Panel2.Controls.Add(Me.fgAcNG)
        Me.scAcNG.Size = New System.Drawing.Size(1262, 491)
        Me.scAcNG.SplitterDistance = 39
        Me.scAcNG.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(680, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "日期"
        '
        'cboAccount_Date_NG
        '
        Me.cboAccount_Date_NG.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAccount_Date_NG.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAccount_Date_NG.FormattingEnabled = True
        Me.cboAccount_Date_NG.Items.AddRange(New Object() {"不限", "今日", "本周", "本月", "上月", "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"})
        Me.cboAccount_Date_NG.Location = New System.Drawing.Point(714, 14)
        Me.cboAccount_Date_NG.Name = "cboAccount_Date_NG"
        Me.cboAccount_Date_NG.Size = New System.Drawing.Size(138, 20)
        Me.cboAccount_Date_NG.TabIndex = 24
        '
        'cboAcNG_Filter
        '
        Me.cboAcNG_Filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAcNG_Filter.FormattingEnabled = True
        Me.cboAcNG_Filter.Location = New System.Drawing.Point(946, 14)
        Me.cboAcNG_Filter.Name = "cboAcNG_Filter"
        Me.cboAcNG_Filter.Size = New System.Drawing.Size(226, 20)
        Me.cboAcNG_Filter.TabIndex = 23
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(874, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "查询关键字"
        '
        'btnAcNG_Filter
        '
        Me.btnAcNG_Filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAcNG_Filter.Location = New System.Drawing.Point(1178, 12)
        Me.btnAcNG_Filter.Name = "btnAcNG_Filter"
        Me.btnAcNG_Filter.Size = New System.Drawing.Size(75, 23)
        Me.btnAcNG_Filter.TabIndex = 22
        Me.btnAcNG_Filter.Text = "查询"
        Me.btnAcNG_Filter.UseVisualStyleBackColor = True
        '
        'lblAcNGInfo
        '
        Me.lblAcNGInfo.AutoSize = True
        Me.lblAcNGInfo.Location = New System.Drawing.Point(10, 17)
        Me.lblAcNGInfo.Name = "lblAcNGInfo"
        Me.lblAcNGInfo.Size = New System.Drawing.Size(17, 12)
        Me.lblAcNGInfo.TabIndex = 17
        Me.lblAcNGInfo.Text = "帐"
        '
        'fgAcNG
        '
        Me.fgAcNG.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgAcNG.AllowEditing = False
        Me.fgAcNG.AllowFiltering = True
        Me.fgAcNG.AutoClipboard = True
        Me.fgAcNG.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgAcNG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgAcNG.Location = New System.Drawing.Point(0, 0)
        Me.fgAcNG.Name = "fgAcNG"
        Me.fgAcNG.Rows.DefaultSize = 20
        Me.fgAcNG.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.fgAcNG.Size = New System.Drawing.Size(1262, 448)
        Me.fgAcNG.TabIndex = 0
        Me.fgAcNG.Tree.Indent = 18
        '
        'tpInv
        '
        Me.tpInv.Controls.Add(Me.scInv)
        Me.tpInv.Location = New System.Drawing.Point(4, 22)
        Me.tpInv.Name = "tpInv"
        Me.tpInv.Size = New System.Drawing.Size(1268, 497)
        Me.tpInv.TabIndex = 2
        Me.tpInv.Text = "库存"
        Me.tpInv.UseVisualStyleBackColor = True
        '
        'scInv
        '
        Me.scInv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scInv.Location = New System.Drawing.Point(0, 0)
        Me.scInv.Name = "scInv"
        '
        'scInv.Panel1
        '
        Me.scInv.Panel1.Controls.Add(Me.fgInv)
        Me.scInv.Panel1.Controls.Add(Me.Panel_Inv)
        '
        'scInv.Panel2
        '
        Me.scInv.Panel2.Controls.Add(Me.dgvLot)
        Me.scInv.Panel2.Controls.Add(Me.lblLot)
        Me.scInv.Size = New System.Drawing.Size(1268, 497)
        Me.scInv.SplitterDistance = 778
        Me.scInv.TabIndex = 17
        '
        'fgInv
        '
        Me.fgInv.AutoClipboard = True
        Me.fgInv.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgInv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgInv.ExtendLastCol = True
        Me.fgInv.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgInv.Location = New System.Drawing.Point(0, 28)
        Me.fgInv.Name = "fgInv"
        Me.fgInv.Rows.DefaultSize = 20
        Me.fgInv.ShowCellLabels = True
        Me.fgInv.Size = New System.Drawing.Size(778, 469)
        Me.fgInv.StyleInfo = resources.GetString("fgInv.StyleInfo")
        Me.fgInv.TabIndex = 19
        Me.fgInv.Tree.Indent = 18
        '
        'Panel_Inv
        '
        Me.Panel_Inv.Controls.Add(Me.Label1)
        Me.Panel_Inv.Controls.Add(Me.txtInv_Filter)
        Me.Panel_Inv.Controls.Add(Me.Label52)
        Me.Panel_Inv.Controls.Add(Me.btnInv_Filter)
        Me.Panel_Inv.Controls.Add(Me.txtOverDueDays)
        Me.Panel_Inv.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Inv.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Inv.Name = "Panel_Inv"
        Me.Panel_Inv.Size = New System.Drawing.Size(778, 28)
        Me.Panel_Inv.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "关键字"
        '
        'txtInv_Filter
        '
        Me.txtInv_Filter.Location = New System.Drawing.Point(51, 4)
        Me.txtInv_Filter.Name = "txtInv_Filter"
        Me.txtInv_Filter.Size = New System.Drawing.Size(198, 21)
        Me.txtInv_Filter.TabIndex = 12
        '
        'Label52
        '
        Me.Label52.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(645, 5)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(77, 12)
        Me.Label52.TabIndex = 18
        Me.Label52.Text = "默认超期天数"
        Me.Label52.Visible = False
        '
        'btnInv_Filter
        '
        Me.btnInv_Filter.Location = New System.Drawing.Point(255, 2)
        Me.btnInv_Filter.Name = "btnInv_Filter"
        Me.btnInv_Filter.Size = New System.Drawing.Size(65, 23)
        Me.btnInv_Filter.TabIndex = 14
        Me.btnInv_Filter.Text = "查询"
        Me.btnInv_Filter.UseVisualStyleBackColor = True
        '
        'txtOverDueDays
        '
        Me.txtOverDueDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOverDueDays.Location = New System.Drawing.Point(727, 2)
        Me.txtOverDueDays.Name = "txtOverDueDays"
        Me.txtOverDueDays.Size = New System.Drawing.Size(46, 21)
        Me.txtOverDueDays.TabIndex = 17
        Me.txtOverDueDays.Text = "365"
        Me.txtOverDueDays.Visible = False
        '
        'dgvLot
        '
        Me.dgvLot.AllowUserToAddRows = False
        Me.dgvLot.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dgvLot.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvLot.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvLot.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.dgvLot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLot.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvLot.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLot.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvLot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLot.Location = New System.Drawing.Point(0, 22)
        Me.dgvLot.Name = "dgvLot"
        Me.dgvLot.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLot.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvLot.RowTemplate.Height = 23
        Me.dgvLot.Size = New System.Drawing.Size(486, 475)
        Me.dgvLot.TabIndex = 14
        '
        'lblLot
        '
        Me.lblLot.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLot.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLot.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblLot.Location = New System.Drawing.Point(0, 0)
        Me.lblLot.Name = "lblLot"
        Me.lblLot.Size = New System.Drawing.Size(486, 22)
        Me.lblLot.TabIndex = 15
        Me.lblLot.Text = "批次清单"
        Me.lblLot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpPro
        '
        Me.tpPro.Controls.Add(Me.scMyPros)
    End Sub

End Class
