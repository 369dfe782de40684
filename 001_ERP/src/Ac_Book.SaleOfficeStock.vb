' Reads stock and ledger views for one Ac_Book, mostly for lots tied to a customer facility
' through Lot.Des_ID. The facility helpers join Inv_Table, or Ac_Table for the dated total, to the
' business unit's lot table (Me.Bu.Lot_Table) and filter by facility, PS_ID or Product_ID and lot
' status. Scalar versions return 0 when nothing matches, and table versions list lots oldest
' first. Those lot tables carry a zero-filled 批次出库数 column; a caller fills it per lot, and
' dtGet_SO_Inv_String reads it back into a summary string. The later functions choose their SQL by
' Ac_Type and, for some types, the Wujin flag.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports DataControl
Partial Public Class Ac_Book

    ''' <summary>
    ''' Sums the signed ledger (Ac_IO times Ac_Quantity) rather than the current Inv_Table, which
    ''' lets the total be taken as of a past date. It only counts lots with status LotStatus.正常使用
    ''' for the given facility and PS_ID.
    ''' </summary>
    Function Get_SO_Inv_Good_ByDate(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal DateX As Date) As Decimal
        Dim y As String = Me.Bu.Lot_Table

        ' The stock at DateX is the signed sum of the ledger's entries up to that day: one day is
        ' added because Ac_Date is kept strictly earlier, so entries dated on DateX count.
        ' Because of Group By, no matching entry yields no row at all rather than a zero sum.
        ' The Nothing branch turns that into 0, and Isnull covers a sum over null quantities.
        Dim rowX As DataRow = ERP_Sql.PRow("Select Isnull(Sum(AcX.Ac_IO*AcX.Ac_Quantity),0) As Inv From " + Ac_Table + " As AcX " + _
        " Inner Join " + y + " As Lot On Lot.LotID=AcX.LotID " + _
        " Where Lot.Des_ID=" & CF_ID & " And AcX.PS_ID=" & PS_ID & _
        " And Lot.LotStatus_ID=" & LotStatus.正常使用 & " And AcX.Ac_Date<@p0 Group By AcX.PS_ID", DateAdd(DateInterval.Day, 1, DateX))

        ' A single-key Group By gives at most one row, so the row is either absent or holds the
        ' one total.
        If rowX Is Nothing Then
            Return 0
        Else
            Return CDec(rowX("Inv"))
        End If

    End Function


    ''' <summary>
    ''' Reads today's quantity from Inv_Table for lots in status LotStatus.成品备货, so it has no date
    ''' cut-off. Group By PS_ID makes no matching lot yield no row, which the Nothing check turns
    ''' into 0.
    ''' </summary>
    Function Get_SO_Inv_Bak(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim y As String = Me.Bu.Lot_Table

        Dim rowX As DataRow = DC.GetRow("Select Isnull(Sum(Inv_Qty),0) As Inv From " + Inv_Table + " As Inv  " + _
        " Inner Join " + y + " As Lot On Lot.LotID=Inv.LotID " + _
        " Where Lot.Des_ID=" & CF_ID & " And Inv.PS_ID=" & PS_ID & _
        " And Lot.LotStatus_ID=" & LotStatus.成品备货 & " Group By Inv.PS_ID")

        If rowX Is Nothing Then
            Return 0
        Else
            Return CDec(rowX("Inv"))
        End If

    End Function

    ''' <summary>
    ''' Same total as Get_SO_Inv_Bak, but for any set of lot statuses passed in, turned into an SQL
    ''' In list.
    ''' </summary>
    Function Get_SO_Inv_ByStatus(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal ListOfStatus As List(Of LotStatus)) As Decimal
        Dim y As String = Me.Bu.Lot_Table
        ' Starting the list with -1 keeps the In clause valid when ListOfStatus is Nothing or
        ' empty: the list is then "(-1)", which matches only lots whose status ID is -1. Statuses
        ' with values 2 and 5 give "(-1,2,5)".
        Dim sv As String = "-1"
        If Not ListOfStatus Is Nothing Then

            For K As Integer = 0 To ListOfStatus.Count - 1
                ' CStr on an enum value yields its numeric value, so the list holds status IDs,
                ' not names.
                sv = sv + "," + CStr(ListOfStatus(K))
            Next
        End If

        sv = "(" + sv + ")"
        Dim rowX As DataRow = DC.GetRow("Select Isnull(Sum(Inv_Qty),0) As Inv From " + Inv_Table + " As Inv  " + _
        " Inner Join " + y + " As Lot On Lot.LotID=Inv.LotID " + _
        " Where Lot.Des_ID=" & CF_ID & " And Inv.PS_ID=" & PS_ID & _
        " And Lot.LotStatus_ID In " & sv & " Group By Inv.PS_ID")

        If rowX Is Nothing Then
            Return 0
        Else
            Return CDec(rowX("Inv"))
        End If

    End Function
    ''' <summary>
    ''' Filters and groups by Inv.Product_ID instead of PS_ID, so stock of every PS_ID under that
    ''' product is added into one total.
    ''' </summary>
    Function Get_SO_Inv_ByProduct_ByStatus(ByVal CF_ID As Integer, ByVal Product_ID As Integer, ByVal ListOfStatus As List(Of LotStatus)) As Decimal
        Dim y As String = Me.Bu.Lot_Table
        Dim sv As String = "-1"
        If Not ListOfStatus Is Nothing Then

            For K As Integer = 0 To ListOfStatus.Count - 1
                sv = sv + "," + CStr(ListOfStatus(K))
            Next
        End If

        sv = "(" + sv + ")"
        Dim rowX As DataRow = DC.GetRow("Select Isnull(Sum(Inv_Qty),0) As Inv From " + Inv_Table + " As Inv  " + _
        " Inner Join " + y + " As Lot On Lot.LotID=Inv.LotID " + _
        " Where Lot.Des_ID=" & CF_ID & " And Inv.Product_ID=" & Product_ID & _
        " And Lot.LotStatus_ID In " & sv & " Group By Inv.Product_ID")

        If rowX Is Nothing Then
            Return 0
        Else
            Return CDec(rowX("Inv"))
        End If

    End Function
    ''' <summary>
    ''' Overload without a facility: it sums the chosen statuses across every destination facility
    ''' for the PS_ID.
    ''' </summary>
    Function Get_SO_Inv_ByStatus(ByVal PS_ID As Integer, ByVal ListOfStatus As List(Of LotStatus)) As Decimal
        Dim y As String = Me.Bu.Lot_Table
        Dim sv As String = "-1"
        If Not ListOfStatus Is Nothing Then

            For K As Integer = 0 To ListOfStatus.Count - 1
                sv = sv + "," + CStr(ListOfStatus(K))
            Next
        End If

        sv = "(" + sv + ")"
        Dim rowX As DataRow = DC.GetRow("Select Isnull(Sum(Inv_Qty),0) As Inv From " + Inv_Table + " As Inv  " + _
        " Inner Join " + y + " As Lot On Lot.LotID=Inv.LotID " + _
        " Where Inv.PS_ID=" & PS_ID & _
        " And Lot.LotStatus_ID In " & sv & " Group By Inv.PS_ID")

        If rowX Is Nothing Then
            Return 0
        Else
            Return CDec(rowX("Inv"))
        End If

    End Function

    ''' <summary>
    ''' Lists each 正常使用 lot for the facility and PS_ID with its current quantity, ordered by LotDate
    ''' then LotID so the oldest lot comes first. 批次出库数 is always 0 here; a caller sets the amount
    ''' drawn from each lot before dtGet_SO_Inv_String reads it.
    ''' </summary>
    Function dtGet_SO_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim y As String = Me.Bu.Lot_Table

        ' The LotStatus join adds no columns; it only filters lots whose status row exists.
        Return DC.GetTable("Select Lot.LotID, Lot.LotNo As 批次号, Lot.LotDate As 入库日期, Lot.LotDescription As 说明, Inv.Inv_Qty As 库存数量, 0 As 批次出库数 " & _
        " From " + Inv_Table + " As Inv " & _
        " Inner Join " & y & " As Lot On Inv.LotID=Lot.LotID " & _
        " Inner Join LotStatus On Lot.LotStatus_ID=LotStatus.LotStatus_ID " & _
        " Where " & _
        " Lot.Des_ID=" & CF_ID & " And Inv.PS_ID=" & PS_ID & _
        " And LotStatus.LotStatus_ID=" & LotStatus.正常使用 & " Order By Lot.LotDate, Lot.LotID", True)

    End Function

    ''' <summary>
    ''' Same grid for 成品备货 lots, with Lot.LotStatus_ID added so callers can tell each row's status.
    ''' </summary>
    Function dtGet_SO_Inv_Bak(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim y As String = Me.Bu.Lot_Table

        Return DC.GetTable("Select Lot.LotID,Lot.LotStatus_ID, Lot.LotNo As 批次号, Lot.LotDate As 入库日期, Lot.LotDescription As 说明, Inv.Inv_Qty As 库存数量, 0 As 批次出库数 " & _
        " From " + Inv_Table + " As Inv " & _
        " Inner Join " & y & " As Lot On Inv.LotID=Lot.LotID " & _
        " Inner Join LotStatus On Lot.LotStatus_ID=LotStatus.LotStatus_ID " & _
        " Where " & _
        " Lot.Des_ID=" & CF_ID & " And Inv.PS_ID=" & PS_ID & _
        " And LotStatus.LotStatus_ID=" & LotStatus.成品备货 & " Order By Lot.LotDate, Lot.LotID", True)

    End Function
    ''' <summary>
    ''' Grid for any status list, with the status name in 状态. The status list is built the same way
    ''' as in Get_SO_Inv_ByStatus, so Nothing or an empty list gives "(-1)".
    ''' </summary>
    Function dtGet_SO_Inv_ByStatus(ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal ListOfStatus As List(Of LotStatus)) As DataTable
        Dim y As String = Me.Bu.Lot_Table
        Dim sv As String = "-1"
        If Not ListOfStatus Is Nothing Then

            For K As Integer = 0 To ListOfStatus.Count - 1
                sv = sv + "," + CStr(ListOfStatus(K))
            Next
        End If

        sv = "(" + sv + ")"
        Return DC.GetTable("Select Lot.LotID,LotStatus.LotStatus_ID, Lot.LotNo As 批次号, Lot.LotDate As 入库日期,LotStatus.LotStatus As 状态, Lot.LotDescription As 说明, Inv.Inv_Qty As 库存数量, 0 As 批次出库数 " & _
        " From " + Inv_Table + " As Inv " & _
        " Inner Join " & y & " As Lot On Inv.LotID=Lot.LotID " & _
        " Inner Join LotStatus On Lot.LotStatus_ID=LotStatus.LotStatus_ID " & _
        " Where " & _
        " Lot.Des_ID=" & CF_ID & " And Inv.PS_ID=" & PS_ID & _
        " And LotStatus.LotStatus_ID In " & sv & " Order By Lot.LotDate, Lot.LotID", True)

    End Function
    ''' <summary>
    ''' Cross-facility grid: 归属客户 comes from Customer_Facility through Lot.Des_ID. Because that join
    ''' is inner, lots whose Des_ID has no Customer_Facility row do not appear.
    ''' </summary>
    Function dtGet_SO_Inv_ByStatus(ByVal PS_ID As Integer, ByVal ListOfStatus As List(Of LotStatus)) As DataTable
        Dim y As String = Me.Bu.Lot_Table
        Dim sv As String = "-1"
        If Not ListOfStatus Is Nothing Then

            For K As Integer = 0 To ListOfStatus.Count - 1
                sv = sv + "," + CStr(ListOfStatus(K))
            Next
        End If

        sv = "(" + sv + ")"
        Return DC.GetTable("Select Lot.LotID,LotStatus.LotStatus_ID,CF.CF_Chinese_Name As 归属客户, Lot.LotNo As 批次号, Lot.LotDate As 入库日期,LotStatus.LotStatus As 状态, Lot.LotDescription As 说明, Inv.Inv_Qty As 库存数量, 0 As 批次出库数 " & _
        " From " + Inv_Table + " As Inv " & _
        " Inner Join " & y & " As Lot On Inv.LotID=Lot.LotID " & _
        " Inner Join LotStatus On Lot.LotStatus_ID=LotStatus.LotStatus_ID " & _
        " Inner Join Customer_Facility As CF On CF.CF_ID=Lot.Des_ID " & _
        " Where " & _
        " Inv.PS_ID=" & PS_ID & _
        " And LotStatus.LotStatus_ID In " & sv & " Order By Lot.LotDate, Lot.LotID", True)

    End Function
    ''' <summary>
    ''' Joins the lots of a grid from the dtGet_SO_Inv_* functions into "lot quantity" pairs
    ''' separated by "; ", skipping rows whose 批次出库数 is null or 0. Rows A1=5, A2=0, A3=2 give "A1 5;
    ''' A3 2"; if no row is nonzero the result is "".
    ''' </summary>
    Function dtGet_SO_Inv_String(ByVal dt As DataTable) As String
        Dim re As String = ""
        For K As Integer = 0 To dt.Rows.Count - 1
            ' 批次号 must not be null here, since it is assigned straight to a String.
            Dim ss As String = dt.Rows(K).Item("批次号")
            Dim sa As Decimal = CDec(DC.Isnull(dt.Rows(K).Item("批次出库数"), 0))
            If sa <> 0 Then
                ' The separator is added only before the second and later entries, so the text
                ' never starts with "; ".
                If re = "" Then
                    re = re + ss + " " + CStr(sa)
                Else
                    re = re + "; " + ss + " " + CStr(sa)
                End If

            End If
         Next
        Return re
    End Function
    ''' <summary>
    ''' Totals the ledger rows of one delivery per facility (Ac_Entity) and PS_ID, with product and
    ''' version names for display. Ac_Quantity is summed without Ac_IO, so the totals are unsigned.
    ''' </summary>
    Function dtGet_SO_Delivery_Content(ByVal Delivery_ID As Long) As DataTable
        Return DC.GetTable("Select CF.CF_ID,CF_Chinese_Name As 客户, " & _
        " SS.PS_ID, Product.Item_ID,Product.Product_PartNo As 客户零件号,Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称,PS_Version.PS_Version As 版本, " & _
        " Sum(SS.Ac_Quantity) As 数量 From " & Me.Ac_Table & " As SS " & _
        " Inner Join Customer_Facility As CF On SS.Ac_Entity=CF.CF_ID " & _
        " Inner Join PS_Version On SS.PS_ID=PS_Version.PS_ID " & _
        " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
        " Where SS.Delivery_ID=" & Delivery_ID & _
        " Group By CF.CF_ID, CF_Chinese_Name, SS.PS_ID,Product.Item_ID,Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb,PS_Version.PS_Version", True)
    End Function
    ''' <summary>
    ''' Per-lot stock of one Item_ID from Inv_Table, with the columns chosen by Ac_Type. 在库日期 is the
    ''' number of days from LotDate to the database server's current date. When no branch returns a
    ''' table, the function returns Nothing.
    ''' </summary>
    Function DB_Get_Inv_Good_Item_Lot(ByVal Item_ID As Integer) As DataTable
        Dim y As String = Me.Inv_Table
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐
                Return DC.GetTable("Select Lot.LotID,Lot.IV_ID,Item_Version.Item_Version As 物料版本, LotDate As 入库日期, Lot.LotNo As 入库批次, Lot.ManuLotNo As 生产批次, Inv_Qty As 库存, " & _
              " Datediff(day,LotDate,Getdate()) As 在库日期, Item.Quality_Guarantee_Days As 质保天数 " & _
              " From " + y + " As A " & _
              " inner join lot on lot.lotid=a.lotid " & _
              " Inner Join Item_version On Lot.IV_Id=item_Version.IV_ID " & _
              " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " & _
              " Where lot.lotstatus_id=" & LotStatus.正常使用 & " And A.Item_ID=" + CStr(Item_ID) + " Order by Lot.LotDate,Lot.LotID ", True)
            ' This branch accepts both 正常使用 and 成品备货 lots and shows the status name. It has no
            ' Order By, so the row order is whatever the server returns.
            Case Ac_Book_Type.成品帐
                Return DC.GetTable("Select Product.Abb As 产品通称, Lot.LotID,Lot.IV_ID,Item_Version.Item_Version As 物料版本,LotDate As 入库日期,LotNo As 批次号, LotStatus.LotStatus As 状态, Inv_Qty As 库存 " & _
                   " From " + y + " As A " & _
                   " Inner Join Product On Product.Product_ID=A.Product_ID " & _
                   " inner join lot on lot.lotid=a.lotid " & _
                   " Inner Join Item_version On Lot.IV_Id=item_Version.IV_ID " & _
                   " Inner Join LotStatus On LotStatus.LotStatus_ID=Lot.LotStatus_ID " & _
                   " Where lot.lotstatus_id In (" & LotStatus.正常使用 & "," & LotStatus.成品备货 & ") And A.Item_ID=" + CStr(Item_ID), True)

            ' These two book types share one query with no status filter, so lots in every status
            ' are listed.
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                Return DC.GetTable("Select Lot.LotID,LotDate As 入库日期,LotNo As 批次号, Inv_Qty As 库存 " & _
              " From " + y + " As A inner join lot on lot.lotid=a.lotid" & _
              " Where A.Item_ID=" + CStr(Item_ID), True)
            Case Ac_Book_Type.在途货物帐
            Case Ac_Book_Type.原材料委外加工客户寄存帐
                ' Same columns and filters as the 零部件帐 branch.
                Return DC.GetTable("Select Lot.LotID,Lot.IV_ID,Item_Version.Item_Version As 物料版本, LotDate As 入库日期, Lot.LotNo As 入库批次, Lot.ManuLotNo As 生产批次, Inv_Qty As 库存, " & _
              " Datediff(day,LotDate,Getdate()) As 在库日期, Item.Quality_Guarantee_Days As 质保天数 " & _
              " From " + y + " As A " & _
              " inner join lot on lot.lotid=a.lotid " & _
              " Inner Join Item_version On Lot.IV_Id=item_Version.IV_ID " & _
              " Inner Join Item On Item.Item_ID=Item_Version.Item_ID " & _
              " Where lot.lotstatus_id=" & LotStatus.正常使用 & " And A.Item_ID=" + CStr(Item_ID) + " Order by Lot.LotDate,Lot.LotID ", True)

        End Select

    End Function
    ''' <summary>
    ''' Ledger entries for one item in status 正常使用, newest Ac_ID first. Only 零部件帐 uses the _With_SA
    ''' field and From helpers; the other listed types share the plain ones, and unlisted types get
    ''' Nothing.
    ''' </summary>
    Function DB_Get_Item_Ac(ByVal Item_ID As Integer) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐
                Return DC.GetTable("Select " & Ac_Part_Field_With_SA() & _
                Ac_Part_From_Table_With_SA() & "Where Item.Item_ID=" & Item_ID & " " & _
                " And Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID desc", True)
            Case Ac_Book_Type.成品帐, Ac_Book_Type.内部成品帐
                Return DC.GetTable("Select " & Me.Ac_Part_Field & _
                Ac_Part_From_Table() & "Where Item.Item_ID=" & Item_ID & " " & _
                " And Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID desc", True)
            Case Ac_Book_Type.原材料委外加工客户寄存帐
                Return DC.GetTable("Select " & Me.Ac_Part_Field & _
                Ac_Part_From_Table() & "Where Item.Item_ID=" & Item_ID & " " & _
                " And Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID desc", True)

        End Select

    End Function
    ''' <summary>
    ''' Ledger entries for one PS_ID in status 正常使用, from the product field and From helpers. "Where
    ''' 1=1" lets every real condition begin with And.
    ''' </summary>
    Function DB_Get_PS_Ac(ByVal PS_ID As Integer) As DataTable
        Return DC.GetTable("Select " & Me.Ac_Pro_Field() & _
        Ac_Pro_From_Table() & "Where 1=1 " & _
         " And " + Ac_Table + ".PS_ID=" & PS_ID & _
         " And Status_ID=" & LotStatus.正常使用, True)

    End Function

    ''' <summary>
    ''' Stock in every lot status except 正常使用 and 成品备货, summed per item (and per PS_ID in 成品帐). The
    ''' user's Filter text is applied after the totals are built. Book types not listed leave s as
    ''' "".
    ''' </summary>
    Function DB_Get_Inv_Bad(ByVal Filter As String) As DataTable
        Dim s As String = ""
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐,Ac_Book_Type.原材料委外加工客户寄存帐
                Dim y As String = Me.Inv_Table
                s = "Select I.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位, Inv As 库存 " & _
                " From" & _
                " (Select a.item_id, Sum(a.Inv_Qty) As Inv From " + y + " As A" & _
                " Where (status_id<>" & LotStatus.正常使用 & " And Status_ID<>" & LotStatus.成品备货 & ") Group By a.Item_ID) As I" & _
                " Inner Join Item On Item.Item_ID=I.Item_ID Where 1=1 And " + t_Item.SQL_Item_Filter(Filter, False)

            Case Ac_Book_Type.成品帐
                Dim y As String = Me.Inv_Table
                s = "Select I.PS_ID,Product.Abb,Product.Product_Chinese_Name As 名称,StandardName.ST_Name  as 标准名称, I.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位, Inv As 库存 " & _
                " From" & _
                " (Select a.PS_ID,a.item_id, Sum(a.Inv_Qty) As Inv From " + y + " As A" & _
                " Where (status_id<>" & LotStatus.正常使用 & " And Status_ID<>" & LotStatus.成品备货 & ") Group By a.PS_ID,A.Item_ID) As I" & _
                " Inner Join Item On Item.Item_ID=I.Item_ID" & _
                " Inner Join PS_Version On PS_Version.PS_ID=I.PS_ID" & _
                " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                " Left Join StandardName On product.stp_id = StandardName.stp_id " & _
                " Where 1=1 And " + DC.SQL_MakeUp_Multi_Filter("Product.Abb,Product.Product_Chinese_Name,Item.Item,item_Name,item_spec2", "I.PS_ID,I.Item_ID", Filter)
        End Select

        Return DC.GetTable(s, True)

    End Function


    ''' <summary>
    ''' Same shape as DB_Get_Inv_Bad, but the totals cover only 成品备货 lots, and the columns carry
    ''' display titles.
    ''' </summary>
    Function DB_Get_Inv_Bad_106(ByVal Filter As String) As DataTable
        Dim s As String = ""
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐,Ac_Book_Type.原材料委外加工客户寄存帐
                Dim y As String = Me.Inv_Table
                s = "Select I.Item_ID,Item As 物料编码, Item_Name As 名称, Item_Spec2 As 规格,Item_Unit As 单位, Inv As 库存 " & _
                " From" & _
                " (Select a.item_id, Sum(a.Inv_Qty) As Inv From " + y + " As A" & _
                " Where (Status_ID=" & LotStatus.成品备货 & ") Group By a.Item_ID) As I" & _
                " Inner Join Item On Item.Item_ID=I.Item_ID Where 1=1 And " + t_Item.SQL_Item_Filter(Filter, False)

            Case Ac_Book_Type.成品帐
                Dim y As String = Me.Inv_Table
                s = "Select I.PS_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,StandardName.ST_Name  as 标准名称, I.Item_ID,Item As 物料编码,Item_Name As 物料名称,Item_Spec2 As 规格,Item_Unit As 单位, Inv As 库存 " & _
                " From" & _
                " (Select a.PS_ID,a.item_id, Sum(a.Inv_Qty) As Inv From " + y + " As A" & _
                " Where status_id=" & LotStatus.成品备货 & "Group By a.PS_ID,A.Item_ID) As I" & _
                " Inner Join Item On Item.Item_ID=I.Item_ID" & _
                " Inner Join PS_Version On PS_Version.PS_ID=I.PS_ID" & _
                " Inner Join Product On Product.Product_ID=PS_Version.Product_ID" & _
                " Left Join StandardName On product.stp_id = StandardName.stp_id" & _
                " Where 1=1 And " + DC.SQL_MakeUp_Multi_Filter("Item,item_Name,item_spec2,Product.Abb,Product.Product_Chinese_Name", "I.Item_ID,I.PS_ID", Filter)
        End Select

        Return DC.GetTable(s, True)

    End Function

    ''' <summary>
    ''' Rebuilds per-lot stock for one item (part types) or one PS_ID (成品帐) from the ledgers of
    ''' every book of this Ac_Type, not just this book. Each book's ledger is summed per lot, the
    ''' sums are added per lot, and lots that net to zero are dropped by Having.
    ''' </summary>
    Function DB_Re_Cal_Inv_Lot(ByVal ID As Long) As DataTable
        Dim s As String = ""
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.五金仓库帐,Ac_Book_Type.原材料委外加工客户寄存帐
                Dim ls As List(Of Ac_Book) = Me.Bu.Get_Ac_Books_byType(Ac_Type)
                Dim sv As String = ""
                Dim a As String
                For K As Integer = 0 To ls.Count - 1
                    a = "Select Sum(Ac_IO*Ac_Quantity) As LQ, LotID From " + ls(K).Ac_Table + " Where Item_ID=" & ID & " Group By LotID "
                    ' The first subquery goes in without a prefix; each later one is appended
                    ' after "Union All".
                    If K = 0 Then
                        sv = a
                    Else
                        ' Union All keeps equal rows from different books. If book 1 gives lot 7
                        ' +10 and book 2 gives lot 7 +10, the lot shows 20; a plain Union would
                        ' merge them to 10.
                        sv = sv + " Union All " + a
                    End If
                Next
                s = "Select Lot.LotID, Lot.LotDate, Item_Version.Item_Version As 版本, Lot.LotNo As 批次号,Lot.LotStatus_ID, Sum(LQ) As 库存数 From (" + sv + ") As Lx" & _
                " Inner Join Lot On Lot.LotID=Lx.LotID " & _
                " Inner Join Item_Version On Lot.IV_ID=Item_Version.IV_ID " & _
                " Group By Lot.LotID, Lot.LotNo, Lot.LotStatus_ID,Lot.LotDate,Item_Version.Item_Version" & _
                " Having Not Sum(LQ)=0 "
            Case Ac_Book_Type.成品帐
                Dim ls As List(Of Ac_Book) = Me.Bu.Get_Ac_Books_byType(Ac_Type)
                Dim sv As String = ""
                Dim a As String
                For K As Integer = 0 To ls.Count - 1
                    a = "Select Sum(Ac_IO*Ac_Quantity) As LQ, LotID From " + ls(K).Ac_Table + " Where PS_ID=" & ID & " Group By LotID "
                    If K = 0 Then
                        sv = a
                    Else
                        sv = sv + " Union All " + a
                    End If
                Next
                ' In 成品帐 only 正常使用 lots are kept. PS_Version is matched on the lot's IV_ID and
                ' this PS_ID, and the left join leaves 版本 null when no version matches.
                s = "Select Lot.LotID, Lot.LotDate, PS_Version.PS_Version As 版本, Lot.LotNo As 批次号, Sum(LQ) As 库存数 From (" + sv + ") As Lx" & _
                " Inner Join Lot On Lot.LotID=Lx.LotID " & _
                " Left Join PS_Version On Lot.IV_ID=PS_Version.IV_ID And PS_Version.PS_ID=" & ID & _
                " Where  Lot.LotStatus_ID=" & LotStatus.正常使用 & " Group By Lot.LotID, Lot.LotNo,Lot.LotDate,Ps_Version.Ps_version Having Not Sum(LQ)=0 "
        End Select

        Return DC.GetTable(s, True)
    End Function

    ''' <summary>
    ''' Latest 1000 ledger entries by Ac_ID with no status filter. When Wujin is set, the part book
    ''' types use the Wujin field and From helpers instead; unlisted types get Nothing.
    ''' </summary>
    Function Get_Ac_Top1000() As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐,Ac_Book_Type.原材料委外加工客户寄存帐
                If Not Wujin Then
                    Return DC.GetTable("Select Top 1000 " & Ac_Part_Field() &
                                   Ac_Part_From_Table() & "Order By Ac_ID desc", True)
                Else
                    Return DC.GetTable("Select Top 1000 " & Ac_Part_Wujin_Field() &
                                  Ac_Part_Wujin_From_Sql() & "Order By Ac_ID desc", True)
                End If

            Case Ac_Book_Type.成品帐
                Return DC.GetTable("Select Top 1000 " & Ac_Pro_Field() &
                                   Ac_Pro_From_Table() & "Order By Ac_ID desc", True)

        End Select

    End Function

    ''' <summary>
    ''' Like Get_Ac_Top1000 but restricted to usable statuses. 在外仓库帐 also accepts 成品备货. The Wujin
    ''' branch, 成品寄存客户帐 and 完工区帐 add no status filter.
    ''' </summary>
    Function Get_Ac_Good_Top1000() As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.原材料委外加工客户寄存帐,Ac_Book_Type.线边仓账
                If Not Wujin Then
                    Return DC.GetTable("Select Top 1000 " & Ac_Part_Field() &
                                  Ac_Part_From_Table() & " Where Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID desc", True)
                Else
                    Return DC.GetTable("Select Top 1000 " & Ac_Part_Wujin_Field() &
                                   Ac_Part_Wujin_From_Sql() & "Order By Ac_ID desc", True)
                End If

            Case Ac_Book_Type.成品帐
                Return DC.GetTable("Select Top 1000 " & Ac_Pro_Field() &
                                   Ac_Pro_From_Table() & " Where Status_ID=" & LotStatus.正常使用 & "Order By Ac_ID desc", True)
            Case Ac_Book_Type.在外仓库帐
                Return DC.GetTable("Select Top 1000 " & Ac_Pro_SO_Field() &
                                   Ac_Pro_SO_From_Table() & " Where (Status_ID=" & LotStatus.正常使用 & " Or Status_ID=" & LotStatus.成品备货 & ")" & "Order By Ac_ID desc", True)
            Case Ac_Book_Type.成品寄存客户帐
                Return DC.GetTable("Select Top 1000 " & Ac_Pro_Sale_Field() &
                                Ac_Pro_Sale_From_Table() & " Order By Ac_ID desc", True)
            Case Ac_Book_Type.完工区帐
                Return DC.GetTable("Select Top 1000 " & Ac_FA_Field_With_SA() &
                                Ac_FA_From_Table_With_SA() & "Where 1=1  Order By Ac_ID desc", True)

        End Select

    End Function

    ''' <summary>
    ''' Warehouse view: part books use the _With_SA helpers unless Wujin is set. The three
    ''' product-side types share the Ac_Pro helpers with a 正常使用 filter.
    ''' </summary>
    Function Get_Ac_Good_Top1000_For_Warehouse() As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.原材料委外加工客户寄存帐
                If Not Wujin Then
                    Return DC.GetTable("Select Top 1000 " & Ac_Part_Field_With_SA() &
                                  Ac_Part_From_Table_With_SA() & " Where Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID desc", True)
                Else

                    Return DC.GetTable("Select Top 1000 " & Ac_Part_Wujin_Field() &
                                 Ac_Part_Wujin_From_Sql() & "Order By Ac_ID desc", True)
                End If

            Case Ac_Book_Type.成品帐, Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                Return DC.GetTable("Select Top 1000 " & Ac_Pro_Field() &
                                   Ac_Pro_From_Table() & " Where Status_ID=" & LotStatus.正常使用 & "Order By Ac_ID desc", True)

        End Select

    End Function
End Class
