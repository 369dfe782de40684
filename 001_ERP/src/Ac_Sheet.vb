Imports DataControl

''' <summary>
''' A sale-office sheet (voucher): its header, a row of the business unit's sheet table
''' (Account_Sheet_&lt;Bu_ID&gt;, Bu.Account_Sheet_Table) keyed by SID, and its rows, the entries of the
''' book's ledger that carry the SID. A new sheet is made for a warehouse, a book and a title; a
''' stored one is read by its table and SID. dtSheet holds the rows as the sheet forms edit them
''' (columns of LoadSheetContent_SQL, with State "Insert", "Update" or "" per row) and Deleted the
''' Ac_IDs of the rows taken out.
''' </summary>
Public Class Ac_Sheet

    Private mSID As Long
    Private mAccount_Sheet_Table As String = ""
    Private mBu As Bu
    Private mAc_Book As Ac_Book
    Private mAc_Title As Ac_Title
    Private mAc_Warehouse As WareHouse
    Private mWID As Integer
    Private mAccount_Delivery As t_Account_Delivery

    Public Property Entity As Integer
    Public Property EntityName As String = ""
    Public Property Sub_Entity_ID As Integer
    Public Property Sub_Entity_Name As String = ""
    Public Property Ac_Day As Date = Today
    Public Property Rno As String = ""
    Public Property Remark As String = ""
    Public Property Doer As Integer
    Public Property Recorder As Integer
    Public Property Quality As Integer
    Public Property IO As Integer
    Public Property IsRed As Boolean
    Public Property ASC_ID As Long
    Public Property Delivery_ID As Long
    Public Property dtSheet As DataTable
    Public Property Deleted As New ArrayList

    ''' <summary>
    ''' A new sheet of title T in book B at the external warehouse W; the title is bound to the book
    ''' and gives the sheet its direction.
    ''' </summary>
    Public Sub New(ByVal W As WareHouse, ByVal B As Ac_Book, ByVal T As Ac_Title)
        mAc_Warehouse = W
        mWID = W.ID
        mAc_Book = B
        mBu = B.Bu
        mAccount_Sheet_Table = B.Bu.Account_Sheet_Table
        If T.Ac_Book Is Nothing Then T.Ac_Book = B
        mAc_Title = T
        IO = T.IO
    End Sub

    ''' <summary>
    ''' The stored sheet SID of table Table, with its book, title and warehouse.
    ''' </summary>
    Public Sub New(ByVal Table As String, ByVal SID As Long)
        Dim S As New t_Account_Sheet(Table, SID)
        mAccount_Sheet_Table = Table
        mSID = S.f_SID
        mAc_Book = New Ac_Book(CLng(S.f_Ac_Book_ID))
        mBu = mAc_Book.Bu
        mAc_Title = mAc_Book.Get_Ac_Title(S.f_Title)
        mWID = S.f_WID
        IO = S.f_IO
        Entity = S.f_Entity
        EntityName = DC.Isnull(S.f_Entity_Name, "")
        Sub_Entity_ID = S.f_Sub_Entity_ID
        Sub_Entity_Name = DC.Isnull(S.f_Sub_Entity_Name, "")
        Ac_Day = S.f_Date
        Rno = DC.Isnull(S.f_RNo, "")
        Remark = DC.Isnull(S.f_Remark, "")
        Doer = S.f_Doer
        Recorder = S.f_Recorder
        Quality = S.f_Quality
        IsRed = S.f_IsRed
        ASC_ID = S.f_ASC_ID
        Delivery_ID = S.f_Delivery_ID
    End Sub

    Public ReadOnly Property SID As Long
        Get
            Return mSID
        End Get
    End Property

    ''' <summary>
    ''' The table the header is stored in.
    ''' </summary>
    Public ReadOnly Property Account_Sheet_Table As String
        Get
            Return mAccount_Sheet_Table
        End Get
    End Property

    Public ReadOnly Property Bu As Bu
        Get
            Return mBu
        End Get
    End Property

    Public ReadOnly Property Ac_Book As Ac_Book
        Get
            Return mAc_Book
        End Get
    End Property

    Public ReadOnly Property Ac_Title As Ac_Title
        Get
            Return mAc_Title
        End Get
    End Property

    ''' <summary>
    ''' The external warehouse of the sheet (its WID), found in the book's company when the sheet was
    ''' read from its table.
    ''' </summary>
    Public ReadOnly Property Ac_Warehouse As WareHouse
        Get
            If mAc_Warehouse Is Nothing AndAlso mWID <> 0 Then
                mAc_Warehouse = mBu.Company.GetWarehouse(mWID)
            End If
            Return mAc_Warehouse
        End Get
    End Property

    ''' <summary>
    ''' The delivery the sheet receives or returns goods of: set by the sheet form, or read from
    ''' Delivery_ID on first use.
    ''' </summary>
    Public Property Account_Delivery As t_Account_Delivery
        Get
            If mAccount_Delivery Is Nothing AndAlso Delivery_ID > 0 Then
                mAccount_Delivery = New t_Account_Delivery(Delivery_ID)
            End If
            Return mAccount_Delivery
        End Get
        Set(ByVal value As t_Account_Delivery)
            mAccount_Delivery = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the header of a sheet written together with others (a combined sheet): date,
    ''' counterparty, record number and remark, and the person fields, delivery and red flag, of
    ''' which a 0 leaves the present value.
    ''' </summary>
    Public Sub FillIn(ByVal D As Date, ByVal xEntity As Integer, ByVal xEntityName As String, ByVal xRno As String,
                      ByVal xDoer As Integer, ByVal xRecorder As Integer, ByVal xQuality As Integer, ByVal xRemark As String,
                      ByVal xDelivery_ID As Integer, ByVal xIsRed As Integer)
        Ac_Day = D
        Entity = xEntity
        EntityName = xEntityName
        Rno = xRno
        Remark = xRemark
        If xDoer <> 0 Then Doer = xDoer
        If xRecorder <> 0 Then Recorder = xRecorder
        If xQuality <> 0 Then Quality = xQuality
        If xDelivery_ID <> 0 Then Delivery_ID = xDelivery_ID
        If xIsRed <> 0 Then IsRed = True
    End Sub

    ''' <summary>
    ''' The header as a row object of its table, with every field of the sheet set.
    ''' </summary>
    Private Function Header(ByVal mop As Op, ByVal Table As String) As t_Account_Sheet
        Dim S As New t_Account_Sheet(Table)
        S.Op = mop
        S.f_IO = IO
        S.f_Date = Ac_Day
        S.f_Y = Ac_Day.Year
        S.f_M = Ac_Day.Month
        S.f_D = Ac_Day.Day
        S.f_Entity = Entity
        S.f_Entity_Name = EntityName
        S.f_Sub_Entity_ID = Sub_Entity_ID
        S.f_Sub_Entity_Name = Sub_Entity_Name
        S.f_Title = mAc_Title.ID
        S.f_RNo = Rno
        S.f_Warehouse = mWID
        S.f_WID = mWID
        S.f_Doer = Doer
        S.f_Recorder = Recorder
        S.f_Quality = Quality
        S.f_Remark = Remark
        S.f_Ac_Book_ID = CInt(mAc_Book.ID)
        S.f_Bu_ID = mBu.ID
        S.f_IsRed = IsRed
        S.f_ASC_ID = ASC_ID
        S.f_Delivery_ID = Delivery_ID
        Return S
    End Function

    ''' <summary>
    ''' Writes the header as a new row of Table inside mop; the sheet takes the new SID.
    ''' </summary>
    Public Sub Insert(ByVal Table As String, ByVal mop As Op)
        Dim S As t_Account_Sheet = Header(mop, Table)
        S.f_Audit = False
        S.Insert(mop, Table)
        mSID = S.IDValue
        mAccount_Sheet_Table = Table
    End Sub

    ''' <summary>
    ''' Writes the header fields back to the stored row inside mop.
    ''' </summary>
    Public Sub Update(ByVal mop As Op)
        Dim S As t_Account_Sheet = Header(mop, mAccount_Sheet_Table)
        S.f_SID = mSID
        S.Update_DirtyCols(mop)
    End Sub

    ''' <summary>
    ''' Writes only the sheet's Delivery_ID back to the stored row inside mop.
    ''' </summary>
    Public Sub Update_Delivery_ID(ByVal mop As Op)
        mop.Update(mAccount_Sheet_Table, t_Account_Sheet.c_Delivery_ID, Delivery_ID, t_Account_Sheet.c_SID, mSID, "")
    End Sub

    ''' <summary>
    ''' The columns of a sheet's rows: ledger keys, product, quantity, stock, lot and status, remark
    ''' and the row's edit state. 库存 of a stored row is what the row may take out when its sheet is
    ''' edited (frmSOSheet checks 数量 against it): its lot's stock of that version and status in the
    ''' book's stock table, with the row's own movement taken back (an out row of 20 on a lot now
    ''' holding 30 gives 50).
    ''' </summary>
    Private Function Content_Select() As String
        Dim T As String = "[" & mAc_Book.Ac_Table & "]"
        Dim I As String = "[" & mAc_Book.Inv_Table & "]"
        Return "Select A.Ac_ID, A.Item_ID, A.IV_ID, A.Product_ID, A.PS_ID, Product.Product_Chinese_Name As 名称, Product.Abb As 产品通称, " &
               "Product.Product_PartNo As 客户零件号, PS_Version.PS_Version As 版本, A.Ac_Unit As 单位, A.Ac_Quantity As 数量, " &
               "Cast(Isnull((Select Sum(Inv.Inv_Qty) From " & I & " As Inv Where Inv.LotID=A.LotID And Inv.PS_ID=A.PS_ID And Inv.Status_ID=A.Status_ID),0) " &
               "- Isnull(A.Ac_IO,0)*Isnull(A.Ac_Quantity,0) As decimal(24,4)) As 库存, A.AcLotNo As 批次, A.LotID, A.Status_ID As LotStatus_ID, LotStatus.LotStatus As 状态, " &
               "Cast(A.Ac_Remark As nvarchar(500)) As 备注, Cast('' As nvarchar(10)) As State " &
               "From " & T & " As A " &
               "Left Join Product On Product.Product_ID=A.Product_ID " &
               "Left Join PS_Version On PS_Version.PS_ID=A.PS_ID " &
               "Left Join LotStatus On LotStatus.LotStatus_ID=A.Status_ID "
    End Function

    ''' <summary>
    ''' SQL of the rows of this stored sheet, in the order they were booked.
    ''' </summary>
    Public Function LoadSheetContent_SQL() As String
        Return Content_Select() & "Where A.SID=" & CLng(mSID) & " Order By A.Ac_ID"
    End Function

    ''' <summary>
    ''' SQL of an empty table with the columns of a sheet's rows, for a new sheet. A red sheet
    ''' (Red True, reversing earlier rows) starts empty with the same columns.
    ''' </summary>
    Public Function NewSheetContent_SQL(ByVal Red As Boolean) As String
        Return Content_Select() & "Where 1=0"
    End Function

    ''' <summary>
    ''' Reads the rows of this stored sheet into dtSheet.
    ''' </summary>
    Public Sub Load_dtSheet()
        dtSheet = PTable(Content_Select() & "Where A.SID=@p0 Order By A.Ac_ID", CLng(mSID))
    End Sub

End Class
