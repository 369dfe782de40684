' Builds extended stock reports for a business unit's account books. Each report is assembled as
' T-SQL text and run through DC.GetTable. Get_Inv_EX chooses a query shape by book type: product
' books reuse Get_Inv, parts and internal books chain temp tables into one batch, and transit and
' external-warehouse books union per-book or per-warehouse sums. Get_Inv_Plus_Safe hands parts
' books to Get_Inv_Plus_Safe_Part. For product books it queries stock split by status, then calls
' Adjust_Pro_Inv_By_Bad_Pallet on the returned table.
Imports DataControl
Imports DataControl.DC

Partial Public Class Ac_Book

    ''' <summary>
    ''' Returns a stock table for book type BT. FilterControl.Text is the search filter, and
    ''' OverDays is the fallback shelf life for items with no guarantee days. Book types not listed
    ''' in the Select Case leave S empty before it reaches DC.GetTable.
    ''' </summary>
    Public Shared Function Get_Inv_EX(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal FilterControl As Control, ByVal OverDays As Integer) As DataTable
        Dim Filter As String = FilterControl.Text

        Dim S As String = ""
        Select Case BT
            Case Ac_Book_Type.成品帐
                ' The product branch returns Get_Inv's table unchanged when there is no active
                ' product book. Otherwise the table is enriched by PS_ID.
                Dim AB As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                Dim DT As DataTable = Get_Inv(iBu, BT, FilterControl, OverDays)
                If AB IsNot Nothing Then
                    AB.Query_Pro_Inv_Ex_St_Info(AB.Bu, DT, "PS_ID")
                End If
                Return DT
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                Dim CB As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
                ' With no active book, a one-column placeholder query from Ac_IO is run instead of
                ' the stock batch.
                If CB Is Nothing Then
                    S = "Select Distinct '无' From Ac_IO"
                    GoTo EndP
                End If
                Dim InvTable As String = CB.Inv_Table
                Dim MaxDate As Date = DC.Get_Db_Today
                ' These books feed the 30-day inflow and outflow subqueries. The window is
                ' anchored on the database's date rather than the client clock.
                Dim Ac30Days As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, DateAdd(DateInterval.Day, -30, MaxDate), MaxDate)

                ' Shelf life per item. A null or non-positive Quality_Guarantee_Days falls back to
                ' OverDays. With OverDays = 180, an item with 0 gets 180 and an item with 365
                ' keeps 365.
                Dim QuaGuaSqL As String = "Select Item_ID, Case When Isnull(Quality_Guarantee_Days,0)<=0 Then " & OverDays & " Else Quality_Guarantee_Days End As Quality_Days From Item "
                Dim IPhraseSql As String = " if object_id('tempdb..#IPhrase') is not null "
                IPhraseSql += " drop table #IPhrase ; "
                ' Gives one phase per component item across every product structure that uses it.
                ' Phrase_ID 6 counts as 0 for the MAX, and the result is 6 only when every phase
                ' found is 6. Phases {3,6} give MAX(3,0) = 3, while {6,6} gives 6.
                IPhraseSql += "select Item_Version.Item_ID , case when MIN(phrase_ID)=6 then 6 else MAX(Phrase_ID2) end as MaxPhrase_ID Into #IPhrase from GS_PS " & vbCrLf
                IPhraseSql += "inner join General_Structure on GS_PS.GS_ID = General_Structure.GS_ID " & vbCrLf
                IPhraseSql += "inner join PS_Version on GS_PS.PS_ID = PS_Version.PS_ID " & vbCrLf
                IPhraseSql += "inner join PS_Version As PV2 on PS_Version.IV_ID = PV2.IV_ID " & vbCrLf
                IPhraseSql += "inner join (Select Product_ID, Phrase_ID, Case When Phrase_ID = 6 then 0 Else Phrase_ID End As Phrase_ID2 From Product) As Product on Product.Product_ID=PV2.Product_ID " & vbCrLf
                IPhraseSql += "Inner Join Item_Version On Item_Version.IV_ID = General_Structure.CIV_ID " & vbCrLf
                IPhraseSql += "group by Item_Version.Item_ID " & vbCrLf
                IPhraseSql += vbCrLf
                Dim ZeroInvItems As String = " if object_id('tempdb..#ZeroI') is not null "
                ZeroInvItems += " drop table #ZeroI ; "
                ZeroInvItems += " Create Table #ZeroI ([Item_ID] [bigint] NULL);"

                Dim sB As List(Of String) = iBu.Get_Ac_Book_Names(BT)
                For i As Integer = Math.Max(0, sB.Count - 2) To sB.Count - 1
                    ZeroInvItems &= " Insert Into #ZeroI Select Distinct Item_ID From [" & sB(i) & "] Where Not Item_ID In (Select Item_ID From #ZeroI); "
                Next
                ZeroInvItems &= " Delete From #ZeroI Where Item_ID In (Select Distinct Item_ID From [" & InvTable & "]);"
                ' #InvItem holds the distinct item/version pairs in stock. It is the driving table
                ' of the main select, and the 30-day subqueries join it, so it must be created
                ' before them.
                Dim InvItem As String = "If Object_ID('tempdb..#InvItem') is not null drop table #InvItem; " & vbCrLf
                InvItem &= "Select Distinct Item_ID, IV_ID Into #InvItem From " & InvTable & "; "
                Dim InvGood As String = " if object_id('tempdb..#InvGood') is not null drop table #InvGood " & vbCrLf
                ' The three status buckets split stock into 好, 备 and everything else, so each row
                ' lands in exactly one. The temp tables keep Item_ID and IV_ID, but the final
                ' select joins them on IV_ID only.
                InvGood &= "Select [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID, Sum(Inv_Qty) As Inv Into #InvGood From [" & InvTable & "] " & DC.Join(InvTable, "Item", "Item_ID") & " Where 1=1 And Status_ID=" & Status_ID.好 & " Group By [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID; " & vbCrLf
                Dim InvBad As String = " if object_id('tempdb..#InvBad') is not null drop table #InvBad " & vbCrLf
                InvBad &= "Select [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID, Sum(Inv_Qty) As Inv Into #InvBad From [" & InvTable & "] " & DC.Join(InvTable, "Item", "Item_ID") & " Where 1=1 And Status_ID<>" & Status_ID.好 & " And Status_ID<>" & Status_ID.备 & " Group By [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID; " & vbCrLf
                Dim InvBack As String = " if object_id('tempdb..#InvBack') is not null drop table #InvBack " & vbCrLf
                InvBack &= "Select [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID, Sum(Inv_Qty) As Inv Into #InvBack From [" & InvTable & "] " & DC.Join(InvTable, "Item", "Item_ID") & " Where Status_ID=" & Status_ID.备 & " Group By [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID; " & vbCrLf
                Dim InvIn30Days As String = " if object_id('tempdb..#in30') is not null drop table #in30 " & vbCrLf
                Dim in30Part As String = ""
                Dim in30Days As String = ""
                ' Inflow rows are those where Ac_IO*Ac_Quantity is positive. When i reaches
                ' Math.Max(0, Count-2), the string is reset, and everything built earlier is
                ' discarded. The union therefore ends up with the last two books, or the single
                ' book when only one exists.
                For i As Integer = 0 To Ac30Days.Count - 1
                    in30Part = "Select InvX.Item_ID,InvX.IV_ID, Ac_IO*Ac_Quantity As In_Q_30 "
                    in30Part &= " From " & Ac30Days.Item(i).Ac_Table
                    in30Part &= " Inner Join #InvItem As InvX On " & Ac30Days.Item(i).Ac_Table & ".IV_ID=InvX.IV_ID "
                    in30Part &= " Where "
                    ' DATEDIFF(d, …) < 30 keeps entries 0 to 29 days old, measured against the
                    ' server's GetDate().
                    in30Part &= " Ac_IO*Ac_Quantity>0 And Datediff(d,Ac_Date,Getdate())<30 "
                    If i = Math.Max(0, Ac30Days.Count - 2) Then
                        in30Days = in30Part
                    Else
                        in30Days &= " Union All " & vbCrLf & in30Part
                    End If
                Next
                InvIn30Days &= "Select Sum(In_Q_30) As In_Q_30,Item_ID,IV_ID Into #in30 From (" & in30Days & ") As SumIn Group By Item_ID,IV_ID " & vbCrLf

                Dim InvOut30Days As String = " if object_id('tempdb..#out30') is not null drop table #out30 " & vbCrLf
                Dim out30Part As String
                Dim out30Days As String = ""
                For i As Integer = 0 To Ac30Days.Count - 1
                    ' Outflow rows have a negative signed quantity, which is negated so the sums
                    ' come out positive. Ac_IO = -1 with Ac_Quantity = 5 yields Out_Q_30 = 5. The
                    ' loop uses the same reset rule as the inflow loop.
                    out30Part = "Select InvX.Item_ID,InvX.IV_ID, -Ac_IO*Ac_Quantity As Out_Q_30 "
                    out30Part &= " From " & Ac30Days.Item(i).Ac_Table
                    out30Part &= " Inner Join #InvItem As InvX On " & Ac30Days.Item(i).Ac_Table & ".IV_ID=InvX.IV_ID "
                    out30Part &= " Where "
                    out30Part &= " Ac_IO*Ac_Quantity<0 And Datediff(d,Ac_Date,Getdate())<30 "
                    If i = Math.Max(0, Ac30Days.Count - 2) Then
                        out30Days = out30Part
                    Else
                        out30Days &= " Union All " & vbCrLf & out30Part
                    End If
                Next
                InvOut30Days &= "Select Sum(Out_Q_30) As Out_Q_30,Item_ID, IV_ID Into #Out30 From (" & out30Days & ") As SumOut Group By Item_ID,IV_ID " & vbCrLf

                Dim OverInvs As String = " if object_id('tempdb..#OverInv') is Not Null drop table #OverInv " & vbCrLf
                ' Expired stock is stock whose lot age exceeds the item's shelf life. With
                ' Quality_Days = 180, a 200-day-old lot counts. No status filter applies here, so
                ' bad and 备 stock are included too.
                OverInvs &= "Select V.IV_ID, Sum(Inv_Qty) As OverInv " & " Into #OverInv " & " From " & InvTable & " As V " & " Inner Join Lot On V.LotID=Lot.LotID " & DC.Join("V", "Item", "Item_ID") & "Inner Join (" & QuaGuaSqL & ") As OD On OD.Item_ID=V.Item_ID " & " Where DateDiff(day,LotDate,GetDate()) > OD.Quality_Days " & " Group By V.IV_ID "

                Dim NearlyOverInvs As String = " if object_id('tempdb..#NearlyOverInv') is Not Null drop table #NearlyOverInv " & vbCrLf
                ' Nearly-expired stock has 0 to 30 days of shelf life left. A 160-day-old lot with
                ' 180 days of shelf life has 20 left and counts. A lot exactly 180 days old has 0
                ' left and counts here, not as expired, because the expiry test uses a strict >.
                NearlyOverInvs &= "Select V.IV_ID, Sum(Inv_Qty) As OverInv " & " Into #NearlyOverInv " & " From " & InvTable & " As V " & " Inner Join Lot On V.LotID=Lot.LotID " & DC.Join("V", "Item", "Item_ID") & "Inner Join (" & QuaGuaSqL & ") As OD On OD.Item_ID=V.Item_ID " & " Where  OD.Quality_Days - DateDiff(day,LotDate,GetDate()) Between 0 And 30 " & " Group By V.IV_ID "

                ' All the temp-table scripts are sent as one batch ahead of the final select,
                ' since the select reads those session-scoped tables. The order matters: #InvItem
                ' must exist before #in30 and #out30 are built.
                S = IPhraseSql & vbCrLf & ZeroInvItems & vbCrLf & InvItem & vbCrLf & InvGood & vbCrLf & InvBad & vbCrLf & InvBack & vbCrLf & InvIn30Days & vbCrLf & InvOut30Days & vbCrLf & OverInvs & vbCrLf & NearlyOverInvs
                ' No falls back to 99999 when there is no WMRO row. 大概可用天数 scales good stock by
                ' the 30-day outflow: 300 in stock with 150 out gives 300*30/150 = 60. It is null
                ' when there was no outflow, and the Bigint conversion drops any fraction.
                S &= "Select Isnull(WMRO.No,99999) As No, Item.Item_ID, X.IV_ID,Item.Item As 物料编码, Item.Item_Name As 名称,Item.Item_Spec2 As 规格, V1.Item_Version As 版本, V2.Item_Version As 最新版本, Product.Abb As 出处产品, Phrase1.Phrase_Name As 首产品项目阶段, Phrase2.Phrase_Name As 综合产品项目状态,#InvGood.Inv As 数量,#NearlyOverInv.OverInv As 接近过期库存, #OverInv.OverInv As 过期库存,#InvBad.Inv As 不合格, #InvBack.Inv As 备品, Item.Item_Unit As 单位,BIn.In_Q_30 As 近30日入库数, BOut.Out_Q_30 As 近30日出库数,Case When Isnull(BOut.Out_Q_30,0)=0 Then Null Else Convert(Bigint,#InvGood.Inv * 30/BOut.Out_Q_30) End As 大概可用天数 " &
                    " From #InvItem As X " &
                    " Inner Join Item_Version As V1 On X.IV_ID=V1.IV_ID " &
                    " Inner Join Item ON Item.Item_ID=X.Item_ID " &
                    " Inner Join Item_Version As V2 On Item.IV_ID=V2.IV_ID " &
                    " Left Join #IPhrase On #IPhrase.Item_ID=Item.Item_ID " &
                    " Left Join Phrase As Phrase2 On Phrase2.Phrase_ID=#IPhrase.MaxPhrase_ID " &
                    " Left Join Product On Item.Item_Product_ID = Product.Product_ID " &
                    " Left Join Phrase As Phrase1 On Product.Phrase_ID=Phrase1.Phrase_ID " &
                    " Left Join #InvGood On X.IV_ID=#InvGood.IV_ID " &
                    " Left Join #InvBad On X.IV_ID=#InvBad.IV_ID " &
                    " Left Join #InvBack On X.IV_ID=#InvBack.IV_ID " &
                    " Left Join #OverInv On X.IV_ID=#OverInv.IV_ID " &
                    " Left Join #NearlyOverInv On X.IV_ID=#NearlyOverInv.IV_ID " &
                    " Left Join #In30 As BIn On X.IV_ID=BIn.IV_ID " &
                    " Left Join #out30 As BOut On X.IV_ID=BOut.IV_ID " &
                    " Left Join WMRO On X.Item_ID=WMRO.Item_ID And WMRO.Bu_ID=" & iBu.ID & " And Ac_Book_Type_ID=" & BT & " Where 1=1 " &
                    " And " & t_Item.SQL_Item_Filter(Filter, False)
                ' Appends the zero-stock items from #ZeroI. Their quantity and available days are
                ' fixed at 0, both version columns show the item's current version, and inflow and
                ' outflow are matched on Item_ID rather than IV_ID.
                S &= " Union All " & vbCrLf
                S &= "Select Distinct 99999 As No, Item.Item_ID, Item.IV_ID,Item.Item As 物料编码, Item.Item_Name As 名称,Item.Item_Spec2 As 规格, V2.Item_Version As 版本, V2.Item_Version As 最新版本, " &
                " Product.Abb As 出处产品, Phrase1.Phrase_Name As 首产品项目阶段, Phrase2.Phrase_Name As 综合产品项目状态, 0 As 数量,Null As 接近过期库存, Null As 过期库存, Null As 不合格, Null As 备品, Item.Item_Unit As 单位,BIn.In_Q_30 As 近30日入库数, BOut.Out_Q_30 As 近30日出库数,0 As 大概可用天数 " &
                " From #ZeroI " & DC.Join("#ZeroI", "Item", "Item_ID") &
                " Inner Join Item_Version As V2 On Item.IV_ID=V2.IV_ID " &
                " Left Join #IPhrase On #IPhrase.Item_ID=Item.Item_ID " &
                " Left Join Phrase As Phrase2 On #IPhrase.MaxPhrase_ID=Phrase2.Phrase_ID " &
                " Left Join Product On Item.Item_Product_ID = Product.Product_ID " &
                " Left Join Phrase As Phrase1 On Product.Phrase_ID=Phrase1.Phrase_ID " &
                " Left Join #in30 As BIn On #ZeroI.Item_ID=BIn.Item_ID " &
                " Left Join #out30 As BOut On #ZeroI.Item_ID=BOut.Item_ID " &
                " Where 1=1 " &
                " And " & t_Item.SQL_Item_Filter(Filter, False)

                Dim Rt As DataTable = DC.GetTable(S, True)
                ' Extra stock details are attached to the returned table by IV_ID after the query
                ' runs.
                Query_Part_Inv_Ex_St_Info(iBu, Rt, "IV_ID")
                Return Rt

            Case Ac_Book_Type.在途货物帐
                ' Transit stock is read from the accounts of every product book, not from an
                ' inventory table.
                Dim CAB As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                Dim SelectSource As String = ""
                For i As Integer = 0 To CAB.Count - 1
                    Dim AB As Ac_Book = CAB(i)
                    ' Keeps movements whose delivery is not done. The Done=0 condition is appended
                    ' directly after the Account_Delivery join text.
                    Dim X1 As String = "Select Item_ID,IV_ID,PS_ID,Product_ID, Ac_Quantity From " & AB.Ac_Table & DC.Join(AB.Ac_Table, "Account_Delivery", "Delivery_ID") & " And Account_Delivery.Done=0 "
                    ' Each book's rows are prepended to the union. S is rebuilt on every pass, so
                    ' the final S covers every book. With no product books, S stays empty.
                    If SelectSource = "" Then SelectSource = X1 Else SelectSource = X1 & " Union All " & SelectSource
                    S = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位 From " &
                        "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Ac_Quantity) As Inv From (" & SelectSource & ") As C Group By Product_ID,PS_ID,Item_ID,IV_ID) As X" &
                        " Inner Join Item ON Item.Item_ID=X.Item_ID" &
                        " Inner Join Product On X.Product_ID=Product.Product_ID" &
                        " Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " &
                        " Where 1=1 And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "X.PS_ID,X.Product_ID,X.Item_ID", Filter)
                Next
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ' Lists each warehouse linked to a book of this type for this business unit,
                ' together with the inventory table that holds its stock.
                Dim WT As DataTable = DC.GetTable("Select Distinct Warehouse.WareHouse_ID,Warehouse.Warehouse_Name,Bu_Ac.Inv_Table From Bu_Ac " _
                    & DC.Join("Bu_Ac", "Bu_W_Ac", "Ac_Book_ID") _
                    & DC.Join("Bu_W_Ac", "Warehouse", "Warehouse_ID") _
                    & " Where Bu_Ac.Ac_Type=" & BT & " And bu_Ac.Bu_ID=" & iBu.ID, True)
                For i As Integer = 0 To WT.Rows.Count - 1
                    ' Each warehouse contributes one block with its name as a literal column,
                    ' single quotes doubled for SQL. The blocks are joined by Union All.
                    Dim s1 As String = "Select '" & Replace(WT.Rows(i)("Warehouse_Name").ToString(), "'", "''") & "'As 仓库, " & Ac_Pro_Field("X") _
                        & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                        & "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Inv_Qty) As Inv From " _
                        & WT.Rows(i)("Inv_Table") _
                        & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " _
                        & "Inner Join Item ON Item.Item_ID=X.Item_ID " _
                        & "Inner Join Product On X.Product_ID=Product.Product_ID " _
                        & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                        & " Where 1=1 And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "X.PS_ID,X.Product_ID,X.Item_ID", Filter)
                    If S = "" Then
                        S = s1
                    Else
                        S &= " Union All " & s1
                    End If
                Next
        End Select

EndP:
        Return DC.GetTable(S, True)

    End Function
    ''' <summary>
    ''' Returns the product stock table for the product book, broken down by status with expired
    ''' stock. Parts and internal books are handed to Get_Inv_Plus_Safe_Part.
    ''' </summary>
    Public Shared Function Get_Inv_Plus_Safe(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal FilterControl As Control, ByVal OverDays As Integer) As DataTable
        Dim Filter As String = FilterControl.Text
        Dim S As String = ""

        Select Case BT
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                Return Get_Inv_Plus_Safe_Part(iBu, BT, FilterControl, OverDays)
            Case Ac_Book_Type.成品帐
                Dim AB As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If AB Is Nothing Then
                    S = "Select Distinct '无' From Ac_IO"
                    GoTo EndP
                End If
                Dim InvTable As String = AB.Inv_Table

                Dim OverInvs As String = " if object_id('tempdb..#OverInv') is Not Null drop table #OverInv " & vbCrLf
                ' Unlike the parts query, product expiry uses a flat age limit: good-status stock
                ' whose lot is older than OverDays days, grouped by PS_ID.
                OverInvs &= "Select V.PS_ID, Sum(Inv_Qty) As OverInv " & " Into #OverInv " & " From " & InvTable & " As V " & " Inner Join Lot On V.LotID=Lot.LotID " & " Where DateDiff(day,LotDate,GetDate())>" & OverDays & " And V.Status_id=" & Status_ID.好 & " Group By V.PS_ID "

                ' VP lists every product/version present in stock. Each status bucket is a
                ' separate per-PS_ID sum left-joined onto it, so a missing bucket shows as null.
                S &= "Select Isnull(WMRO.No,99999) As No," & Ac_Pro_Field("VP") & ", Phrase.Phrase_Name As 项目阶段,  GInv.GoodInv As 数量, #OverInv.OverInv As 过期库存, KInv.BakInv As 备品备件, BInv.BadInv As 冻结库存, Item.Item_Unit As 单位 " &
                    " From (Select Distinct PS_ID,Product_ID,Item_ID,IV_ID From " & InvTable & ") As VP " &
                    " Left Join  (Select PS_ID, Sum(Inv_Qty) As GoodInv From " & InvTable & " Where Status_ID=" & Status_ID.好 & " Group By PS_ID) As GInv On VP.PS_ID=GInv.PS_ID " &
                    " Left Join  (Select PS_ID, Sum(Inv_Qty) As BakInv From " & InvTable & " Where Status_ID=" & Status_ID.备 & " Group By PS_ID) As KInv On VP.PS_ID=KInv.PS_ID " &
                    " Left Join  (Select PS_ID, Sum(Inv_Qty) As BadInv From " & InvTable & " Where Status_ID<>" & Status_ID.好 & " And Status_ID<>" & Status_ID.备 & " Group By PS_ID) As BInv On VP.PS_ID=BInv.PS_ID " &
                    " Left Join #OverInv On VP.PS_ID=#OverInv.PS_ID" &
                    " Inner Join Item ON Item.Item_ID=VP.Item_ID" &
                    " Inner Join Product On VP.Product_ID=Product.Product_ID" &
                    " Inner Join PS_Version On PS_Version.PS_ID=VP.PS_ID " &
                    " Left Join Phrase On Product.Phrase_ID=Phrase.Phrase_ID" &
                    " Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & iBu.ID & " And WMRO.Ac_Book_Type_ID=" & BT &
                    " Where 1=1 And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "VP.PS_ID,VP.Product_ID,VP.Item_ID", Filter)
                ' Zero-stock rows come from the active product book's account table.
                Dim ProTable As String = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐).Ac_Table


                S &= " Union All "
                S &= " Select Distinct 99999 As No, " & Ac_Pro_Field(ProTable) & ", Phrase.Phrase_Name As 项目阶段, 0 As 数量,Null As 过期库存, Null As 备品备件, Null As 冻结库存, Item.Item_Unit As 单位" &
                    " From " & ProTable &
                    " Inner Join Item ON Item.Item_ID=" & ProTable & ".Item_ID " &
                    " Inner Join Product On " & ProTable & ".Product_ID=Product.Product_ID " &
                    " Inner Join PS_Version On PS_Version.PS_ID=" & ProTable & ".PS_ID " &
                    " Left Join Phrase On Product.Phrase_ID=Phrase.Phrase_ID " &
                    " Where 1=1 And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", ProTable & ".PS_ID," & ProTable & ".Product_ID,Item.Item_ID", Filter) & " And Item.Item_ID Not In (Select Item_ID From " & InvTable & ")"
                ' The #OverInv script runs first in the same batch. Wrapping the union lets the
                ' whole result be ordered by No, so rows without a WMRO number sort last.
                S = OverInvs & "Select * From (" & S & ") As XXX Order By No "
        End Select
EndP:
        Dim DT As DataTable = DC.GetTable(S, True)
        ' The product-book path adjusts the 数量 and 冻结库存 columns for bad pallets after the query.
        ' When there is no active product book, the placeholder result is returned unadjusted.
        If BT = Ac_Book_Type.成品帐 Then
            Dim b As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
            If b IsNot Nothing Then
                b.Adjust_Pro_Inv_By_Bad_Pallet(iBu, DT, "数量", "冻结库存")
            End If
        End If
        Return DT

    End Function

End Class
