Imports DataControl

Partial Public Class Ac_Book
    '------会计期初期末金额
    ''' <summary>
    ''' 获取账户，所有项目,SD0开始日，ED0截止日
    ''' </summary>
    ''' <param name="SD0">开始日，包含SD0</param>
    ''' <param name="ED0">截止日，包含ED0</param>
    ''' <param name="Filter">过滤，含物料编码,名称，品名，规格等</param>
    ''' <param name="Precise">过滤，是否精确包含，默认否</param>
    Public Function Get_Ac_Before_Date_Sum_Part(ByVal SD0 As Date, ByVal ED0 As Date, ByVal Filter As String, Optional ByVal Precise As Boolean = False) As DataTable
        ' SD0 is cut to midnight and ED0 is moved to 23:59:59 on its own day, so both end days
        ' count in full whatever time the caller passes. For example, an ED0 at 10:15 still takes
        ' rows posted at 18:00 that day.
        Dim d0 As New Date(SD0.Year, SD0.Month, SD0.Day, 0, 0, 0)
        Dim d1 As New Date(ED0.Year, ED0.Month, ED0.Day, 23, 59, 59)
        ' Both bounds become text and sit inside single quotes in every statement below. Pre_date
        ' is inclusive for the period sums but exclusive for the opening balance, so a row is
        ' never counted in both.
        Dim Pre_date As String = DC.Date_To_SQL_String(d0)
        Dim ED1 As String = DC.Date_To_SQL_String(d1)
        '------------------------------------------计算期初库存
        Dim Sx As String = "Select Acx.Item_ID,Sum(Ac_IO*Ac_Quantity) As Invx Into #InvX From " & vbCrLf
        Dim Tinvx As String = ""
        ' l1 holds every book of this type and feeds only the opening and closing balances, which
        ' need the full history. l holds the books returned for SD0..ED0 and feeds only the period
        ' sums.
        Dim l1 As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Ac_Type) '全部帐
        Dim l As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Ac_Type, SD0, ED0) '查期间帐
        ' Each book adds one Select. The first starts the text and later ones are joined with
        ' Union All, so rows from all books are summed per item as if they were one table.
        For m As Integer = 0 To l1.Count - 1
            Dim tb As String = l1(m).Ac_Table
            If Tinvx = "" Then
                ' Only rows whose lot is in 正常使用 status count toward the balances and the in/out
                ' totals. The inner join to Lot also drops rows with no matching lot.
                Tinvx = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date<'" & Pre_date & "'" & vbCrLf
            Else
                Tinvx &= " Union All Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date<'" & Pre_date & "'" & vbCrLf
            End If
        Next
        ' Sum(Ac_IO*Ac_Quantity) nets inbound against outbound. For example, rows of +1×10 and
        ' -1×4 dated before SD0 give Invx 6 for that item.
        Sx &= "(" & Tinvx & ") As Acx Group By Item_ID; " & vbCrLf
        '-----------计算期末库存
        Dim Sy As String = "Select Acy.Item_ID,Sum(Ac_IO*Ac_Quantity) As Invy Into #Invy From " & vbCrLf
        Dim Tinvy As String = ""
        For m As Integer = 0 To l1.Count - 1
            Dim tb As String = l1(m).Ac_Table
            If Tinvy = "" Then
                ' The closing balance uses <= ED1, so it includes the period rows. Continuing the
                ' example, inbound 8 and outbound 2 inside the period give Invy 6+8-2 = 12.
                Tinvy = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date<='" & ED1 & "'" & vbCrLf
            Else
                Tinvy &= " Union All Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date<='" & ED1 & "'" & vbCrLf
            End If
        Next
        Sy &= "(" & Tinvy & ") As Acy Group By Item_ID; " & vbCrLf
        '-----------------------计算统计期内入库，发生入库的才选出来S0Item
        Dim S2 As String = "Select SIn.Item_ID,(Case When Ac_IO=1 Then Sum(Ac_Quantity) Else Null end) As InQty Into #SIn From " & vbCrLf
        Dim TSIn As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            If TSIn = "" Then
                TSIn = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            Else
                TSIn &= " Union All Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            End If
        Next
        ' Grouping by Item_ID and Ac_IO, then HAVING on the CASE, drops every non-inbound group,
        ' so #SIn keeps one row per item that had inbound rows. Inbound rows of 5 and 3 give InQty
        ' 8.
        S2 &= " ( " & Period_Rows(TSIn) & " ) As SIn Group By Item_ID,Ac_IO Having not (Case When Ac_IO=1 Then Sum(Ac_Quantity) Else Null end) is null;" & vbCrLf
        '-----------------------计算统计期内出库，发生出库的才选出来S0Item
        Dim S3 As String = "Select SOut.Item_ID,(Case When Ac_IO=-1 Then Sum(Ac_Quantity) Else Null end) As OutQty Into #SOut From " & vbCrLf
        Dim TSOut As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            If TSOut = "" Then
                TSOut = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            Else
                TSOut &= " Union All Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            End If
        Next
        ' This mirrors #SIn for Ac_IO=-1, so #SOut has one row per item with outbound rows and a
        ' positive OutQty.
        S3 &= " ( " & Period_Rows(TSOut) & " ) As SOut Group By Item_ID,Ac_IO Having not (Case When Ac_IO=-1 Then Sum(Ac_Quantity) Else Null end) is null;" & vbCrLf
        '-----------------------------采购入库
        Dim S4 As String = "Select SPur.Item_ID,Sum(Ac_IO*Ac_Quantity) As PurQty Into #SPur From " & vbCrLf
        Dim TSPur As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            Dim t As String = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] " & vbCrLf
            t &= " Where Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            ' Unlike the totals above, these category sums have no Lot join and no status filter.
            ' Ac_Title supplies the title condition, which is wrapped in parentheses so its own Or
            ' terms stay inside the And.
            t &= " And  (" & Ac_Title.Get_Title_Purchase("") & ")"
            If TSPur = "" Then
                TSPur = t
            Else
                TSPur &= " Union All " & t
            End If
        Next
        ' The purchase, half-part and other-in sums (#SPur, #SHalf, #SSelf, #SOtherIn) use the
        ' signed Ac_IO*Ac_Quantity, so an outbound row under the same title reduces them.
        S4 &= " ( " & Period_Rows(TSPur) & " ) As SPur Group By Item_ID;" & vbCrLf
        '--------------------------半成品入库
        Dim S5 As String = "Select SHalf.Item_ID,Sum(Ac_IO*Ac_Quantity) As HalfQty Into #SHalf From " & vbCrLf
        Dim TSHalf As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            Dim t As String = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] " & vbCrLf
            t &= " Where Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            t &= " And  (" & Ac_Title.Get_Title_Half_Part_In() & ")"
            If TSHalf = "" Then
                TSHalf = t
            Else
                TSHalf &= " Union All " & t
            End If
        Next
        S5 &= " ( " & Period_Rows(TSHalf) & " ) As SHalf Group By Item_ID;" & vbCrLf
        '--------自制车间入库
        Dim S6 As String = "Select SSelf.Item_ID,Sum(Ac_IO*Ac_Quantity) As SelfQty Into #SSelf From " & vbCrLf
        Dim TSSelf As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            Dim t As String = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] " & vbCrLf
            t &= " Where Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            t &= " And  (" & Ac_Title.Get_Title_Self_Made("") & ")"
            If TSSelf = "" Then
                TSSelf = t
            Else
                TSSelf &= " Union All " & t
            End If
        Next
        S6 &= " ( " & Period_Rows(TSSelf) & " ) As SSelf Group By Item_ID;" & vbCrLf
        '--------其它入库
        Dim S7 As String = "Select SOtherIn.Item_ID,Sum(Ac_IO*Ac_Quantity) As OtherInQty Into #SOtherIn From " & vbCrLf
        Dim TSOter As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            Dim t As String = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] " & vbCrLf
            t &= " Where Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            t &= " And  (" & Ac_Title.Get_Title_Other_In() & ")"
            If TSOter = "" Then
                TSOter = t
            Else
                TSOter &= " Union All " & t
            End If
        Next
        S7 &= " ( " & Period_Rows(TSOter) & " ) As SOtherIn Group By Item_ID;" & vbCrLf
        '---------------生产使用
        Dim S8 As String = "Select SManu.Item_ID,Sum(Ac_Quantity) As ManuQty Into #SManu From " & vbCrLf
        ' The manufacture, experiment and other-out sums (#SManu, #SExperi, #SOtherOut) add plain
        ' Ac_Quantity with no sign, so they come out positive for outbound quantities.
        Dim TSManu As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            Dim t As String = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] " & vbCrLf
            t &= " Where Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            t &= " And  (" & Ac_Title.Get_Title_Manufacture_Out() & ")"
            If TSManu = "" Then
                TSManu = t
            Else
                TSManu &= " Union All " & t
            End If
        Next
        S8 &= " ( " & Period_Rows(TSManu) & " ) As SManu Group By Item_ID;" & vbCrLf
        '-----------------实验使用
        Dim S9 As String = "Select SExperi.Item_ID,Sum(Ac_Quantity) As ExperiQty Into #SExperi From " & vbCrLf
        Dim TSExperi As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            Dim t As String = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] " & vbCrLf
            t &= " Where Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            t &= " And  (" & Ac_Title.Get_Title_Experiment_Out() & ")"
            If TSExperi = "" Then
                TSExperi = t
            Else
                TSExperi &= " Union All " & t
            End If
        Next
        S9 &= " ( " & Period_Rows(TSExperi) & " ) As SExperi Group By Item_ID;" & vbCrLf
        '-------------------其它出库
        Dim S10 As String = "Select SOtherOut.Item_ID,Sum(Ac_Quantity) As OtherOutQty Into #SOtherOut From " & vbCrLf
        Dim TSOterOut As String = ""
        For m As Integer = 0 To l.Count - 1
            Dim tb As String = l(m).Ac_Table
            Dim t As String = "Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] " & vbCrLf
            t &= " Where Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "'" & vbCrLf
            t &= " And  (" & Ac_Title.Get_Title_Other_Out() & ")"
            If TSOterOut = "" Then
                TSOterOut = t
            Else
                TSOterOut &= " Union All " & t
            End If
        Next
        S10 &= " ( " & Period_Rows(TSOterOut) & " ) As SOtherOut Group By Item_ID;" & vbCrLf
        '--------------------------------------------------process
        Dim S As String = Sx & Sy & S2 & S3 & S4 & S5 & S6 & S7 & S8 & S9 & S10
        ' The left joins from Item keep every item, and Isnull turns a missing temp row into 0.
        ' The Not(...) clause then drops items whose eleven figures are all zero, and the filter
        ' from t_Item narrows by code, name or spec.
        S &= " Select Item.Item_ID,Item.KisCode,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格, " & _
             " Isnull(#InvX.InvX,0) As 开始库存,Isnull(#SIn.InQty,0) As 入库, Isnull(#Sout.OutQty,0) As 出库,Isnull(#Invy.Invy,0) As 截止库存, " & vbCrLf & _
             " Isnull(#SPur.PurQty,0) AS 采购入库," & vbCrLf & _
             " Isnull(#SHalf.HalfQty,0) AS 半成品入库," & vbCrLf & _
             " Isnull(#SSelf.SelfQty,0) As 自制车间入库, " & vbCrLf & _
             " Isnull(#SOtherIn.OtherInQty,0) AS 其它入库, " & vbCrLf & _
             " Isnull(#SManu.ManuQty,0) AS 生产使用," & vbCrLf & _
             " Isnull(#SExperi.ExperiQty,0) AS 实验使用," & vbCrLf & _
             " Isnull(#SOtherOut.OtherOutQty,0) AS 其它出库 " & vbCrLf & _
             " From Item " & _
             " Left Join #Invx on #Invx.Item_ID=Item.Item_ID " & _
             " Left Join #Invy on #Invy.Item_ID=Item.Item_ID " & _
             " Left Join #sin on #sin.Item_ID=Item.Item_ID " & _
             " Left Join #sout on #sout.Item_ID=Item.Item_ID " & _
             " Left Join #SPur on #SPur.Item_ID=Item.Item_ID " & _
             " Left Join #SHalf on #SHalf.Item_ID=Item.Item_ID " & _
             " Left Join #SSelf on #SSelf.Item_ID=Item.Item_ID " & _
             " Left Join #SOtherIn on #SOtherIn.Item_ID=Item.Item_ID " & _
             " Left Join #SManu on #SManu.Item_ID=Item.Item_ID " & _
             " Left Join #SExperi on #SExperi.Item_ID=Item.Item_ID " & _
             " Left Join #SOtherOut on #SOtherOut.Item_ID=Item.Item_ID " & _
             " Where " & t_Item.SQL_Item_Filter(Filter, Precise) & _
             " And Not (" & vbCrLf & _
             " Isnull(#InvX.InvX,0)=0 And Isnull(#SIn.InQty,0)=0 And Isnull(#Sout.OutQty,0)=0 And Isnull(#Invy.Invy,0)=0 " & _
             " And Isnull(#Spur.PurQty,0)=0" & vbCrLf & _
             " And Isnull(#SHalf.HalfQty,0) =0 And Isnull(#SSelf.SelfQty,0)=0" & vbCrLf & _
             " And Isnull(#SOtherIn.OtherInQty,0)=0 And Isnull(#SManu.ManuQty,0)=0" & vbCrLf & _
             " And Isnull(#SExperi.ExperiQty,0)=0 And Isnull(#SOtherOut.OtherOutQty,0)=0" & vbCrLf & _
             "  ) " & _
             " Order By Item.Item_ID" & vbCrLf
        ' Everything runs in one GetTable call, so the # tables made early in the batch are still
        ' visible to the final Select in the same session.
        Return DC.GetTable(S, True)
    End Function

    ''' <summary>
    ''' With no book in the period the union text stays empty, and "( ) As X" would not parse. This
    ''' zero-row Select with the same three typed columns keeps the statement valid, so the temp
    ''' table is created empty and its figures read 0 through Isnull.
    ''' </summary>
    Private Function Period_Rows(ByVal t As String) As String
        If t = "" Then
            Return "Select Cast(Null As bigint) As Item_ID,Cast(Null As smallint) As Ac_IO,Cast(Null As decimal(24,4)) As Ac_Quantity Where 1=0"
        End If
        Return t
    End Function

    ''' <summary>
    ''' 获取账户按产品编码等分类，所有项目,SD0开始日，ED0截止日
    ''' </summary>
    ''' <param name="SD0">开始日，包含SD0</param>
    ''' <param name="ED0">截止日，包含ED0</param>
    ''' <param name="Filter">过滤，含物料编码,名称，品名，规格等</param>
    ''' <param name="Precise">过滤，是否精确包含，默认否</param>
    Public Function Get_Ac_Before_Date_Sum_Pro(ByVal SD0 As Date, ByVal ED0 As Date, ByVal Filter As String, Optional ByVal Precise As Boolean = False) As DataTable
        ' The day bounds work the same way as in the part version: from midnight of SD0 to
        ' 23:59:59 of ED0.
        Dim d0 As New Date(SD0.Year, SD0.Month, SD0.Day, 0, 0, 0)
        Dim d1 As New Date(ED0.Year, ED0.Month, ED0.Day, 23, 59, 59)
        Dim Pre_date As String = DC.Date_To_SQL_String(d0)
        Dim ED1 As String = DC.Date_To_SQL_String(d1)
        ' ADate holds the shared period condition used for every book copied into #w.
        Dim ADate As String = " Ac_Date>='" & Pre_date & "' And Ac_Date<='" & ED1 & "' "
        Dim l0 As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Ac_Type) '全部帐
        Dim l As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Ac_Type, SD0, ED0) '查期间帐
        ' If either book list is empty, the method shows a message box and returns Nothing, so
        ' callers must check for Nothing before using the table.
        If l0.Count = 0 Or l.Count = 0 Then
            MsgBox("尚未建立成品帐。")
            Return Nothing
        End If
        '----------------------------------PIDs含I0所有ID（库存+入库）
        Dim sc As String = DC.GetTempTable("#w")
        sc &= DC.GetTempTable("#PIDs")
        sc &= " Create Table #PIDs ([Item_ID] [bigint] NULL,PS_ID int null) ; " & vbCrLf
        ' #w holds the period rows of every book in l, with the columns the later sums need. Each
        ' period figure then reads one table instead of re-unioning the books. Ac_ID is NOT NULL
        ' there.
        sc &= " Create Table #w ([Ac_Date] [datetime] NULL,[Ac_IO] [smallint] NULL,[Ac_Title_ID] [smallint] NULL ," & _
                        "[Ac_Quantity] [decimal](24, 4) NULL,[Item_ID] [bigint] NULL ,[IV_ID] [int] NULL ,PS_ID int null, Product_ID int null, " & _
                        "[LotID] [bigint] NULL ,[Ac_Entity] [bigint] NULL ,[Ac_ID] [bigint] NOT NULL,Delivery_ID bigint null ) ; " & vbCrLf
        '-----------------期间数据加入#w
        For m As Integer = 0 To l.Count - 1
            ' Unlike the part version there is no Lot join or status filter, so every period row
            ' of each book is copied.
            sc &= " Insert Into #w (Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,ps_id,product_ID,LotID,Ac_Entity,Ac_ID,delivery_ID) " & _
                  " Select Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity,Item_ID,IV_ID,ps_id,product_id,LotID,Ac_Entity,Ac_ID,delivery_ID " & _
                  " From " & l(m).Ac_Table & " Where " & ADate & " ;" & vbCrLf
        Next
        '------------------------------------------计算期初库存
        Dim Sx As String = "Select Acx.Item_ID,Acx.PS_ID,Sum(Ac_IO*Ac_Quantity) As Invx Into #InvX From " & vbCrLf
        Dim Tinvx As String = ""
        For m As Integer = 0 To l0.Count - 1
            Dim tb As String = l0(m).Ac_Table
            If Tinvx = "" Then
                ' Opening stock here is kept per Item_ID and PS_ID across all books in l0, using
                ' the same signed sum and the strict < Pre_date bound.
                Tinvx = "Select Item_ID,PS_ID,Ac_IO,Ac_Quantity From [" & tb & "] Where Ac_Date<'" & Pre_date & "'" & vbCrLf
            Else
                Tinvx &= " Union All Select Item_ID,PS_ID,Ac_IO,Ac_Quantity From [" & tb & "] Where Ac_Date<'" & Pre_date & "'" & vbCrLf
            End If
        Next
        Sx &= "(" & Tinvx & ") As Acx Group By Item_ID,PS_ID; " & vbCrLf
        '-----------计算期末库存
        Dim Sy As String = "Select Acy.Item_ID,PS_ID,Sum(Ac_IO*Ac_Quantity) As Invy Into #Invy From " & vbCrLf
        Dim Tinvy As String = ""
        For m As Integer = 0 To l0.Count - 1
            Dim tb As String = l0(m).Ac_Table
            If Tinvy = "" Then
                Tinvy = "Select Item_ID,PS_ID,Ac_IO,Ac_Quantity From [" & tb & "] Where Ac_Date<='" & ED1 & "'" & vbCrLf
            Else
                Tinvy &= " Union All Select Item_ID,PS_ID,Ac_IO,Ac_Quantity From [" & tb & "] Where Ac_Date<='" & ED1 & "'" & vbCrLf
            End If
        Next
        Sy &= "(" & Tinvy & ") As Acy Group By Item_ID,PS_ID; " & vbCrLf
        '-----------------------计算统计期内入库，发生入库的才选出来S0Item
        Dim S2 As String = "Select SIn.Item_ID,SIn.PS_ID,(Case When Ac_IO=1 Then Sum(Ac_Quantity) Else Null end) As InQty Into #SIn From " & vbCrLf
        Dim TSIn As String = ""
        TSIn = "Select Item_ID,PS_ID,Ac_IO,Ac_Quantity From #w " & vbCrLf
        ' #SIn and #SOut use the same HAVING trick as the part version, but group by PS_ID as well
        ' and read only from #w.
        S2 &= " ( " & TSIn & " ) As SIn Group By Item_ID,PS_ID,Ac_IO Having not (Case When Ac_IO=1 Then Sum(Ac_Quantity) Else Null end) is null;" & vbCrLf
        '-----------------------计算统计期内出库，发生出库的才选出来S0Item
        Dim S3 As String = "Select SOut.Item_ID,SOut.PS_ID,(Case When Ac_IO=-1 Then Sum(Ac_Quantity) Else Null end) As OutQty Into #SOut From " & vbCrLf
        Dim TSOut As String = ""
        TSOut = "Select Item_ID,PS_ID,Ac_IO,Ac_Quantity From #w " & vbCrLf
        S3 &= " ( " & TSOut & " ) As SOut Group By Item_ID,PS_ID,Ac_IO Having not (Case When Ac_IO=-1 Then Sum(Ac_Quantity) Else Null end) is null;" & vbCrLf
        '-----------------------------生产入库量
        Dim S4 As String = "Select Item_ID,PS_ID,Sum(Ac_Quantity) As ManuIn_Qty Into #ManuIn_qty " & _
                           "From #w Where (" & Ac_Title.Get_Title_Pro_ManuIn() & ") " & _
                           "Group by Item_ID,PS_ID;" & vbCrLf
        '--------------------------其它入库量
        Dim S5 As String = "Select Item_ID,PS_ID,Sum(Ac_Quantity) As OtherIn_Qty Into #OtherIn_qty " & _
                           "From #w Where (" & Ac_Title.Get_Title_Pro_OtherIn() & _
                           ") Group by Item_ID,PS_ID;" & vbCrLf
        '-------------------------------国内销售量（含其他销售）  
        Dim S6 As String = "Select Item_ID, PS_ID, Sum(Ac_Quantity) As Out_Inside Into #Out_InSide "
        S6 &= "From ("
        '-------销售出库的国内销售量
        S6 &= "Select Item_ID, PS_ID,Ac_Quantity From #w t "
        ' Delivery rows are matched to Account_Delivery. Abroad=0 counts as domestic, and title
        ' 665 is left out here because it is summed separately into #Out_Sample.
        S6 &= "Inner Join Account_Delivery d on Not t.Delivery_ID Is Null And t.Delivery_ID=d.Delivery_ID "
        S6 &= "Where d.Abroad=0 And (d.Mass=1 OR d.Mass=0) And Not t.Ac_Title_ID=" & 665
        '------其他销售出库的国内销售量
        S6 &= " Union All "
        S6 &= "Select Item_ID, PS_ID,Ac_Quantity From #w t "
        S6 &= "Where Ac_Title_ID In (" & 606 & "," & 616 & ") "
        ' Rows with titles 606 and 616 also count as domestic when the entity is a
        ' Customer_Facility with CF_Country=1 that no Bu lists as its ID_Customer.
        S6 &= " And Ac_Entity IN (Select CF_ID From Customer_Facility Where CF_Country=1 And Not CF_ID In (Select ID_Customer From Bu Where Not ID_Customer Is Null)) "
        S6 &= ") As Out Group By Item_ID, PS_ID; "
        '-------------------------------国外销售量（含其他销售）  
        Dim S7 As String
        ' The foreign sum is appended to S6 rather than S7, so it runs directly after the domestic
        ' one.
        S6 &= "Select Item_ID,PS_ID,Sum(Ac_Quantity) As Out_Outside Into #Out_OutSide "
        S6 &= "From ("
        '-------销售出库的国外销售量
        S6 &= "Select Item_ID,PS_ID,Ac_Quantity From #w t "
        S6 &= "Inner Join Account_Delivery d on Not t.Delivery_ID Is Null And t.Delivery_ID=d.Delivery_ID "
        S6 &= "Where d.Abroad=1 And (d.Mass=1 OR d.Mass=0) And Not t.Ac_Title_ID=" & 665
        '------其他销售出库的国外销售量
        S6 &= "Union All "
        S6 &= "Select Item_ID,PS_ID,Ac_Quantity From #w t "
        S6 &= "Where Ac_Title_ID In (" & 606 & "," & 616 & ") "
        ' For foreign rows with titles 606 and 616, only CF_Country<>1 is checked. No ID_Customer
        ' exclusion is applied here.
        S6 &= " And Ac_Entity In (Select CF_ID From Customer_Facility Where CF_Country<>1)"
        S6 &= ") As Out Group By Item_ID,PS_ID;" & vbCrLf
        '---------------------------样品用量
        S7 = "Select Item_ID,PS_ID,Sum(Ac_Quantity) As Out_Sample Into #Out_Sample From #w t "
        S7 &= "Inner Join Account_Delivery d on  Not t.Delivery_ID Is Null And t.Delivery_ID=d.Delivery_ID "
        ' #Out_Sample takes only title 665 delivery rows. In the next statement, #Out_Other, And
        ' binds before Or: a row counts if it matches Get_Title_Pro_OtherOut, or if it has title
        ' 606, 610 or 616 and its entity is some Bu's ID_Customer.
        S7 &= "Where t.Ac_Title_ID In (" & 665 & ") Group By Item_ID,PS_ID;" & vbCrLf
        '-------------------------------其他出库:除开 其他销售 到集团内外的量（SSellOther+Insert ……Ac_Entity In (Select ID_Customer ……）  
        Dim S8 As String = "Select Item_ID,PS_ID,sum(Ac_Quantity) As Out_Other Into #Out_Other From #w t" & _
                           " Where (" & Ac_Title.Get_Title_Pro_OtherOut() & _
                           ")  Or  Ac_Title_ID In (" & 606 & "," & 610 & "," & 616 & ") " & _
                           " And Ac_Entity In (Select ID_Customer From Bu Where Not ID_Customer Is Null) " & _
                           " Group By Item_ID,PS_ID; " & vbCrLf


        ' Every (Item_ID, PS_ID) pair seen in the period is inserted first. #InvX then adds only
        ' PS_IDs not yet present, so items held at the start but idle in the period still appear.
        ' A null PS_ID fails the Not In test and is not added.
        Dim SPIDs As String = "Insert Into #PIDs (Item_ID,PS_ID) Select Distinct Item_ID,PS_ID From #w;"
        SPIDs &= "Insert Into #PIDs (Item_ID,PS_ID) Select Distinct Item_ID,PS_ID From #InvX " & _
                 " Where Not PS_ID In (Select PS_ID From #PIDs Where Not PS_ID Is Null);"

        '---------------------------------
        Dim S As String = sc & Sx & Sy & S2 & S3 & S4 & S5 & S6 & S7 & S8 & SPIDs
        ' Inner joins to Item, PS_Version and Product keep only pairs with a known product
        ' version. The temp tables are joined by PS_ID alone. The six category columns are not
        ' wrapped in Isnull, so they come back as DBNull where there are no rows, unlike the four
        ' balance columns.
        S &= " Select  Item.Item_ID,Item.KisCode, I.PS_ID, Product_Chinese_Name As 产品名称, Product_PartNo As 客户零件号, " & vbCrLf & _
            " Isnull(#InvX.InvX,0) As 开始库存,Isnull(#SIn.InQty,0) As 入库, Isnull(#Sout.OutQty,0) As 出库,Isnull(#Invy.Invy,0) As 截止库存,  " & _
             " #ManuIn_qty.ManuIn_qty As 生产入库," & vbCrLf & _
             " #OtherIn_qty.OtherIn_qty As 其它入库," & vbCrLf & _
             " #Out_InSide.Out_InSide As 发国内," & vbCrLf & _
             " #Out_OutSide.Out_OutSide As 发国外," & _
             " #Out_Sample.Out_Sample As 发样品," & _
             " #Out_Other.Out_Other As 其它出库 " & _
             " From #PIDs As I " & vbCrLf & _
             " Inner Join Item On I.Item_ID=Item.Item_ID " & _
             " Inner Join PS_Version On I.PS_ID=PS_Version.PS_ID " & _
             " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & vbCrLf & _
             " Left Join #InvX On I.PS_ID=#InvX.PS_ID " & _
             " Left Join #InvY On I.PS_ID=#InvY.PS_ID " & _
             " Left Join #SIn On I.PS_ID=#SIn.PS_ID " & vbCrLf & _
             " Left Join #SOut On I.PS_ID=#SOut.PS_ID " & _
             " Left Join #ManuIn_qty On I.PS_ID=#ManuIn_qty.PS_ID " & _
             " Left Join #OtherIn_qty On I.PS_ID=#OtherIn_qty.PS_ID " & _
             " Left Join #Out_InSide On I.PS_ID=#Out_InSide.PS_ID " & _
             " Left Join #Out_OutSide On I.PS_ID=#Out_OutSide.PS_ID " & _
             " Left Join #Out_Sample On I.PS_ID=#Out_Sample.PS_ID " & _
             " Left Join #Out_Other On I.PS_ID=#Out_Other.PS_ID "

        ' Only the product filter applies here. Rows with all-zero figures are not removed, unlike
        ' the part version.
        S &= " Where " & t_Item.SQL_Item_Product_Filter(Filter, Precise)
        ' This is a single batch as well, so #w, #PIDs and the other # tables exist when the final
        ' Select runs.
        Return DC.GetTable(S, True)
    End Function

End Class
