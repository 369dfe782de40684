Imports DataControl

''' <summary>
''' The month bounds, the stock and in-transit queries, the customer and version lists and the
''' price look-ups that Real_Time_Stat_Sale and Real_Time_Stat_Inv_Too_Much read. They work per
''' customer facility (CF_ID) and product version (PS_ID) over the outside-warehouse books (SO) of
''' iBu, the books and status codes the cell details (GetDetail_InvLm, GetDetail_Inv_M,
''' ShowDetail_OnWay_Detail_V3) read per facility, so that the report and its details agree.
''' </summary>
Partial Public Class SaleReport_Union_CF

    ''' <summary>
    ''' The first day of the report month (Ye, Mo).
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function

    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function

    ''' <summary>
    ''' The exclusive end of the report month, the first day of the next month: ranges test
    ''' Ac_Date &gt;= Get_SD and &lt; Get_ED. For Mo = 12 it is 1 January of the next year.
    ''' </summary>
    Private Function Get_ED() As Date
        Return DateAdd(DateInterval.Month, 1, New Date(Ye, Mo, 1))
    End Function

    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return DateAdd(DateInterval.Month, 1, New Date(Ye, Mo, 1))
    End Function

    ''' <summary>
    ''' The distinct CF_IDs of all tables, ordered by Customer_ID, then CF_ID. An ID missing from
    ''' Customer_Facility is dropped.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim Result As New List(Of Long)
        For J As Integer = 0 To dt.Length - 1
            For I As Integer = 0 To dt(J).Rows.Count - 1
                If IsDBNull(dt(J).Rows(I)("CF_ID")) Then Continue For
                Dim CF_ID As Long = dt(J).Rows(I)("CF_ID")
                If Not Result.Contains(CF_ID) Then Result.Add(CF_ID)
            Next
        Next
        If Result.Count = 0 Then Return Result
        Return DC.Column_To_ListOfLong(frmSOSheet.Query_P("Select CF_ID From Customer_Facility Where CF_ID In (" & _
                                                          String.Join(",", Result.Select(Function(x, i) "@p" & i)) & ") Order By Customer_ID,CF_ID ", Result.Cast(Of Object).ToArray), "CF_ID")
    End Function

    ''' <summary>
    ''' The distinct PS_IDs of all tables in the order first seen.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim Result As New List(Of Long)
        For J As Integer = 0 To dt.Length - 1
            For I As Integer = 0 To dt(J).Rows.Count - 1
                If IsDBNull(dt(J).Rows(I)("PS_ID")) Then Continue For
                Dim PS_ID As Long = dt(J).Rows(I)("PS_ID")
                If Not Result.Contains(PS_ID) Then Result.Add(PS_ID)
            Next
        Next
        Return Result
    End Function

    ''' <summary>
    ''' The PS_IDs one facility has in any of the tables, in the facility's program order
    ''' (Cu_Pm.CF_PM_No, then program and Pm_PD.No). Versions of a product without a program of this
    ''' facility are kept.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim Result As New List(Of Long)
        For J As Integer = 0 To dt.Length - 1
            Dim Rows() As DataRow = dt(J).Select("CF_ID=" & CF_ID)
            For I As Integer = 0 To Rows.Length - 1
                If IsDBNull(Rows(I)("PS_ID")) Then Continue For
                Dim PS_ID As Long = Rows(I)("PS_ID")
                If Not Result.Contains(PS_ID) Then Result.Add(PS_ID)
            Next
        Next
        If Result.Count = 0 Then Return Result
        Dim Ordered As List(Of Long) = DC.Column_To_ListOfLong(frmSOSheet.Query_P("Select PS_Version.PS_ID From PS_Version " & _
                       " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                       " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                       " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=@p0" & _
                       " Where PS_Version.PS_ID In (" & String.Join(",", Result.Select(Function(x, i) "@p" & (i + 1))) & ")" & _
                       " Order By Cu_Pm.CF_PM_No, Pm_PD.Program_ID, Pm_PD.No ", New Object() {CF_ID}.Concat(Result.Cast(Of Object)).ToArray), "PS_ID")
        ' A product in several programs comes back once per program: each version is listed once.
        Dim Distinct As New List(Of Long)
        For Each PS_ID As Long In Ordered
            If Not Distinct.Contains(PS_ID) Then Distinct.Add(PS_ID)
        Next
        Return Distinct
    End Function

    ''' <summary>
    ''' Opening stock per facility and version: the lot balances in status 101, 106, 107 and 102
    ''' posted before the first day of the report month, over every SO book of iBu. The
    ''' facility is the lot's Des_ID.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO)
        If LT.Count = 0 Then Return "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Qty "
        Dim SD As Date = Get_SD()
        Dim SQL As String = ""
        For I As Integer = 0 To LT.Count - 1
            Dim SS As String = "Select L.Des_ID As CF_ID, Lx.PS_ID, Lx.Product_ID, Sum(Lx.Qty) As Qty From " & _
                               " (Select LotID, PS_ID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & LT(I).Ac_Table & "] " & _
                               " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) " & _
                               " And Ac_Date< '" & SD & "'" & _
                               " Group By LotID, PS_ID, Product_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                               " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                               " Group By L.Des_ID, Lx.PS_ID, Lx.Product_ID "
            If I = 0 Then
                SQL = SS
            Else
                SQL &= " Union All " & vbCrLf & SS
            End If
        Next
        ' One row per facility and version, whatever the number of books.
        Return "Select CF_ID, PS_ID, Product_ID, Sum(Qty) As Qty From (" & SQL & ") As Inv_Lm Group By CF_ID, PS_ID, Product_ID "
    End Function

    ''' <summary>
    ''' Closing stock per facility and version: everything posted before Get_ED, split into GoodQty
    ''' (status 101, 106) and NGQty (status 107, 102).
    ''' </summary>
    Private Function SQL_Inv() As String
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO)
        If LT.Count = 0 Then Return "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As GoodQty, 0 As NGQty "
        Dim ED As Date = Get_ED()
        Dim SQL As String = ""
        For I As Integer = 0 To LT.Count - 1
            Dim SS As String = "Select L.Des_ID As CF_ID, Lx.PS_ID, Lx.Product_ID, " & _
                               " Sum(Case When Status_ID=101 Or Status_ID=106 Then Qty Else 0 End) As GoodQty, " & _
                               " Sum(Case When Status_ID=107 Or Status_ID=102 Then Qty Else 0 End) As NGQty " & _
                               " From (Select LotID, Status_ID, PS_ID, Product_ID, Sum(Ac_IO*Ac_Quantity) As Qty From [" & LT(I).Ac_Table & "] " & _
                               " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) " & _
                               " And Ac_Date< '" & ED & "'" & _
                               " Group By LotID, Status_ID, PS_ID, Product_ID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " & _
                               " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " & _
                               " Group By L.Des_ID, Lx.PS_ID, Lx.Product_ID "
            If I = 0 Then
                SQL = SS
            Else
                SQL &= " Union All " & vbCrLf & SS
            End If
        Next
        Return "Select CF_ID, PS_ID, Product_ID, Sum(GoodQty) As GoodQty, Sum(NGQty) As NGQty From (" & SQL & ") As Inv " & _
               " Group By CF_ID, PS_ID, Product_ID "
    End Function

    ''' <summary>
    ''' Goods in transit to each facility at the end of month Y/M, per version: what is open now
    ''' (shipped under titles 657/658 on deliveries not done, less what the SO books already
    ''' received against them), plus receipts (801) against a delivery posted on or after the month
    ''' end, less shipments dated on or after the month end. Example: 30 open now, 10 received and
    ''' 15 shipped since gives 25.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal Y As Integer, ByVal M As Integer) As String
        Dim LT As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO)
        Dim D_ED As Date = Get_ED(Y, M)

        ' Part 1: open deliveries, shipped less received.
        Dim Part_Now As String
        Dim Ac_Now As DataTable = frmSOSheet.Query_P("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                    " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=@p0", iBu.ID)
        If Ac_Now.Rows.Count > 0 Then
            Dim Out_Now As String = ""
            For I As Integer = 0 To Ac_Now.Rows.Count - 1
                Dim SS As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                                   " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                   " Inner Join " & CStr(Ac_Now.Rows(I)("Ac_Table")) & " As Ac On Ac.SID=ADS.SID " & _
                                   " Where Isnull(AD.Done,0)=0 And ADS.Ac_Title_ID In (657,658) And AD.Bu_ID=" & iBu.ID & _
                                   " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                Out_Now = If(I = 0, SS, Out_Now & " Union All " & vbCrLf & SS)
            Next
            Out_Now = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & Out_Now & ") As Books Group By CF_ID, PS_ID, Product_ID "

            Dim In_Now As String = ""
            For Each B As ERP.Ac_Book In LT
                If B.Ac_Table = "" Then Continue For
                Dim SS As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & B.Ac_Table & " As Ac " & _
                                   " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " & _
                                   " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID & _
                                   " Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
                In_Now = If(In_Now = "", SS, In_Now & " Union All " & SS)
            Next
            If In_Now = "" Then In_Now = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As In_Qty "
            In_Now = "Select CF_ID, PS_ID, Product_ID, Sum(In_Qty) As In_Qty From (" & In_Now & ") As Books Group By CF_ID, PS_ID, Product_ID "

            Part_Now = "Select Isnull(D.CF_ID,R.CF_ID) As CF_ID, Isnull(D.PS_ID,R.PS_ID) As PS_ID, Isnull(D.Product_ID,R.Product_ID) As Product_ID, " & _
                       " Isnull(D.Delivery_Qty,0) - Isnull(R.In_Qty,0) As OnWayQty " & _
                       " From (" & Out_Now & ") As D " & _
                       " Full Outer Join (" & In_Now & ") As R On D.CF_ID=R.CF_ID And D.PS_ID=R.PS_ID "
        Else
            Part_Now = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty "
        End If

        ' Part 2: shipments dated on or after the month end.
        Dim Part_Out_After As String = ""
        Dim Ac_After As DataTable = frmSOSheet.Query_P("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " & _
                                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                                    " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " & _
                                    " Where AD.Delivery_Date>=@p0 And ADS.Ac_Title_ID In (657,658) And AD.Bu_ID=@p1", D_ED, iBu.ID)
        For I As Integer = 0 To Ac_After.Rows.Count - 1
            Dim SS As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " & _
                               " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                               " Inner Join " & CStr(Ac_After.Rows(I)("Ac_Table")) & " As Ac On Ac.SID=ADS.SID " & _
                               " Where AD.Delivery_Date>='" & DC.Date_To_SQL_String(D_ED) & "' And ADS.Ac_Title_ID In (657,658) And AD.Bu_ID=" & iBu.ID & _
                               " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
            Part_Out_After = If(I = 0, SS, Part_Out_After & " Union All " & vbCrLf & SS)
        Next
        If Part_Out_After = "" Then Part_Out_After = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        Part_Out_After = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & Part_Out_After & ") As Books Group By CF_ID, PS_ID "

        ' Part 3: receipts against a delivery posted on or after the month end.
        Dim Part_In_After As String = ""
        For Each B As ERP.Ac_Book In LT
            If B.Ac_Table = "" Then Continue For
            Dim SS As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty From " & B.Ac_Table & " As Ac " & _
                               " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0)>0 And Ac.Ac_Date>='" & DC.Date_To_SQL_String(D_ED) & "' " & _
                               " Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
            Part_In_After = If(Part_In_After = "", SS, Part_In_After & " Union All " & SS)
        Next
        If Part_In_After = "" Then Part_In_After = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As In_Qty "
        Part_In_After = "Select CF_ID, PS_ID, Product_ID, Sum(In_Qty) As In_Qty From (" & Part_In_After & ") As Books Group By CF_ID, PS_ID, Product_ID "

        Return "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " & _
               " Isnull(VNow.OnWayQty,0) + Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty " & _
               " From (" & Part_Now & ") As VNow " & _
               " Full Outer Join (" & Part_In_After & ") As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " & _
               " Left Join (" & Part_Out_After & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "
    End Function

    ''' <summary>
    ''' The set price of a version: the bulk price, then the spare-part price, of this month's
    ''' prices, then of the expired ones, first by PS_ID, then by Product_ID. A value under 0.0001
    ''' counts as missing; 0 when all miss.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Return Find_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID, "批量含税价", "备品含税价")
    End Function

    ''' <summary>
    ''' The spare-part (back-out) price of a version: the same chain as Get_PS_Price, each step
    ''' trying the spare-part price before the bulk price.
    ''' </summary>
    Private Function Get_PS_Price_Back(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Return Find_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID, "备品含税价", "批量含税价")
    End Function

    Private Function Find_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal PS_ID As Integer, ByVal Product_ID As Integer,
                                ByVal FirstCol As String, ByVal SecondCol As String) As Decimal
        Dim Price As Decimal = 0
        For Each Key As String In New String() {"CF_ID,PS_ID", "CF_ID,Product_ID"}
            Dim KeyValue As Object() = If(Key = "CF_ID,PS_ID", New Object() {CF_ID, PS_ID}, New Object() {CF_ID, Product_ID})
            For Each T As DataTable In New DataTable() {dtPrice, dtOldPrice}
                For Each Col As String In New String() {FirstCol, SecondCol}
                    Price = DC.Isnull(DC.Find_In_Table(T, Key, KeyValue, Col), 0)
                    If Math.Abs(Price) >= 0.0001 Then Return Price
                Next
            Next
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The stock value of one facility: good stock (dtInv.GoodQty) plus goods in transit
    ''' (dtOnWay.Qty), each at its set price times 0.75. Example: 10 good and 4 in transit at 20 give
    ''' 210. Rounded to two decimals.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_CF(ByVal CF_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim Value As Decimal = 0
        For Each R As DataRow In dtInv.Select("CF_ID=" & CF_ID)
            Value += DC.Isnull(R("GoodQty"), 0) * Get_PS_Price(dtPrice, dtOldPrice, CF_ID, R("PS_ID"), R("Product_ID")) * 0.75
        Next
        For Each R As DataRow In dtOnWay.Select("CF_ID=" & CF_ID)
            Value += DC.Isnull(R("Qty"), 0) * Get_PS_Price(dtPrice, dtOldPrice, CF_ID, R("PS_ID"), DC.Isnull(R("Product_ID"), 0)) * 0.75
        Next
        Return Format(Value, "###,###,###,###,###,##0.##")
    End Function

    ''' <summary>
    ''' The out value of one facility over the rows of dtIO (SQL_In_Out or SQL_In_Out_Accu): SetOut
    ''' at the set price plus BackOut at the spare-part price. Example: SetOut 10 at 2.5 and BackOut
    ''' 4 at 3 give 37. A null BackOut counts as 0. Rounded to two decimals.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value(ByVal CF_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim Value As Decimal = 0
        For Each R As DataRow In dtIO.Select("CF_ID=" & CF_ID)
            Dim PS_ID As Integer = R("PS_ID")
            Dim Product_ID As Integer = R("Product_ID")
            Value += DC.Isnull(R("SetOut"), 0) * Get_PS_Price(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
            Value += DC.Isnull(R("BackOut"), 0) * Get_PS_Price_Back(dtPrice, dtOldPrice, CF_ID, PS_ID, Product_ID)
        Next
        Return Format(Value, "###,###,###,###,###,##0.##")
    End Function
End Class
