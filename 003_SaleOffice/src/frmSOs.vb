Imports System.Data
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Const values are compiled into every place in this class that uses them, so a change takes
    ''' effect only after a rebuild. Both are typed Long.
    ''' </summary>
    Private Const EM_ID As Long = 24
    Private Const EMV_ID As Long = 518

    ''' <summary>
    ''' Held as a string, so it keeps its exact text and any comparison is textual. For example,
    ''' "2.10" sorts before "2.3" because the character '1' comes before '3'.
    ''' </summary>
    Private Const EM_Version As String = "2.3"

    '-- AC Group must config here
    ''' <summary>
    ''' Dim at class level declares a Private field, the same access as the fields marked Private.
    ''' </summary>
    Dim Root As TreeNode

    '-- Formats and Styles

    '-- Member Variants 
    Dim iAct As ERP.Ac_Title         'Data Control

    '-- AC Search
    ''' <summary>
    ''' String fields start as Nothing, not as an empty string, until query text is assigned.
    ''' </summary>
    Dim Ac_SQL As String
    Dim Ac_Sum_Value_SQL As String 'New 2013-07-10

    ''' <summary>
    ''' Nothing until an instance is created.
    ''' </summary>
    Private dgvIstSumAgent As DataControl.DgvSum_Agent

    '-- Out/In/Deliver + Checked to Sale 
    Dim Cur_CF As ERP.t_Customer_Facility
    ''' <summary>
    ''' Each name has its own As clause. The Integer fields start at 0 and OutCF_Name starts as
    ''' Nothing. OutStatus starts at the zero value of ERP.LotStatus, which need not be a named
    ''' member of that enum.
    ''' </summary>
    Dim OutCF_ID As Integer
    Dim OutCF_Name As String
    Dim OutProgram_ID As Integer
    Dim OutAc_Title As Integer
    Dim OutCF_Base_ID As Integer
    ''' <summary>
    ''' Date fields start at Date.MinValue, not Nothing, so a "not yet set" check has to compare
    ''' against Date.MinValue.
    ''' </summary>
    Dim Out_SD As Date, Out_ED As Date

    Private dtProNo As DataTable

    ' On Way Products
    Private OW_CF_ID As Integer, OW_SD As Date, OW_ED As Date

    ' report
    Private SaleReport As ERP.t_Sale_Report.SaleReportType
    ''' <summary>
    ''' Each of these fields shares its type's name. Within this class, the bare name refers to the
    ''' field.
    ''' </summary>
    Private SaleReport_ByCF As SaleReport_ByCF
    Private SaleReport_ByCF_Product As SaleReport_ByCF_Product
    Private SaleReport_ByCu As SaleReport_ByCustomer
    Private SaleReport_ByCF_ManySHB As SaleReport_ByCF_ManySHB
    Private SaleReport_ByCF_ManySHB_Product As SaleReport_ByCF_ManySHB_Product
    Private SaleReport_ByCu_ManySHB As SaleReport_ByCustomer_ManySHB

    ' So Plan

    ''' <summary>
    ''' Typed Object so it can hold any cell value, including Nothing. Value types stored here are
    ''' boxed, and Is compares references, so two equal boxed values are not Is-equal; compare with
    ''' Object.Equals instead.
    ''' </summary>
    Private OldCellValue As Object

    ''' <summary>
    ''' Container for components that are not child controls. It is Nothing until assigned, so any
    ''' code disposing it must check for Nothing first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

End Class
