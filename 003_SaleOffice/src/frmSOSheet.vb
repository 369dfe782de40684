' Designer-side part of the frmSOSheet form: it releases designer-created components on disposal
' and declares the form-level fields that hold the form's working objects and tables.
Imports System.Data.OleDb
Imports System.Data.SqlClient.SqlConnection
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Windows.Forms.ComboBox
Imports System.Drawing.Printing
Imports DataControl.modDeclare
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSOSheet
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form's dispose run even if releasing the components throws.
        Try
            ' components stays Nothing when the designer added none, and managed components are
            ' released only when disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region " Declarations "
    ''' <summary>
    ''' None of these fields is initialized here, so each is Nothing until assigned.
    ''' </summary>
    Dim mOp As DataControl.Op
    Dim Wa As ERP.WareHouse
    Dim Bo As ERP.Ac_Book
    Dim Ti As ERP.Ac_Title
    Dim dtSelect As DataTable
    Dim originalDT As DataTable
    Dim Sheet As ERP.Ac_Sheet
    Dim Asc As ERP.t_Account_Sheet_Combine
    Dim ItemFilter As String
    Dim IniItem As ArrayList
    Dim theDelivery As ERP.t_Account_Delivery
#End Region
End Class
