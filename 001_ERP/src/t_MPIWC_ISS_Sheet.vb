''' <summary>Table: MPIWC_ISS_Sheet (t_MPIWC_ISS_Sheet)
''' An issue sheet: parts handed from the warehouse to a production plan line (MPIWC_ID) of a work
''' centre at ISS_Moment by Issuer; Accepted when the line signed for them.
''' </summary>
Public Class t_MPIWC_ISS_Sheet
    Inherits BaseTable

    ''' <summary>
    ''' MIS_ID is the key of the sheet. BroadCastIssuance uses Bu_ID and Issuer to pick the readers
    ''' and WC_ID to name the work centre.
    ''' </summary>
    Public Const c_MIS_ID As String = "MIS_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_WC_ID As String = "WC_ID"
    Public Const c_MPIWC_ID As String = "MPIWC_ID"
    Public Const c_ISS_Moment As String = "ISS_Moment"
    Public Const c_Issuer As String = "Issuer"
    Public Const c_Issuer_name As String = "Issuer_name"
    Public Const c_Accepted As String = "Accepted"
    Public Const c_Accepted_Moment As String = "Accepted_Moment"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "MIS_ID,Bu_ID,WC_ID,MPIWC_ID,ISS_Moment,Issuer,Issuer_name,Accepted,Accepted_Moment"
    ''' <summary>
    ''' cl_Field_C is identical to cl_Field, and both match mCols in order. s_F and s_F_C return
    ''' them unchanged.
    ''' </summary>
    Public Const cl_Field_C As String = "MIS_ID,Bu_ID,WC_ID,MPIWC_ID,ISS_Moment,Issuer,Issuer_name,Accepted,Accepted_Moment"
    ''' <summary>
    ''' All sum and decimal groups are empty, so the corresponding s_ overrides return empty text.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "MPIWC_ISS_Sheet"

    ''' <summary>
    ''' This is shared, so MIS_ID is the key for every sheet. MPIWC_ISS rows point back to a sheet
    ''' through a column of the same name.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_MIS_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_MPIWC_ISS_Sheet; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"mis_id", "bu_id", "wc_id", "mpiwc_id", "iss_moment", "issuer", "issuer_name", "accepted", "accepted_moment"})

#Region "固定代码"
    ''' <summary>
    ''' These overrides only hand back the cl_ constants above, so a field group is changed by
    ''' editing its constant.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
        End Get
    End Property

    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal Value As String)
            mDefault_ConnectionString = Value
        End Set
    End Property

    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal Value As String)
            mDefault_DataBase = Value
        End Set
    End Property

    ''' <summary>
    ''' The base constructors run before the field initialisers, so an empty name falls back to MPIWC_ISS_Sheet.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "MPIWC_ISS_Sheet"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' For example, e_Accepted is 7 and gives "accepted". Any value outside 0..8 makes the list
    ''' indexer throw.
    ''' </summary>
    Public Function GetColName(index As en_MPIWC_ISS_Sheet)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each setter stores the value through MyBase.SetValue and then passes the same column name to
    ''' NewDirtyCol.
    ''' </summary>
    Public Property f_MIS_ID() As Long
        Get
            Return MyBase.GetValue(c_MIS_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_MIS_ID, Value)
            NewDirtyCol(c_MIS_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_WC_ID() As Integer
        Get
            Return MyBase.GetValue(c_WC_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_WC_ID, Value)
            NewDirtyCol(c_WC_ID)
        End Set
    End Property
    Public Property f_MPIWC_ID() As Long
        Get
            Return MyBase.GetValue(c_MPIWC_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_MPIWC_ID, Value)
            NewDirtyCol(c_MPIWC_ID)
        End Set
    End Property
    Public Property f_ISS_Moment() As Date
        Get
            Return MyBase.GetValue(c_ISS_Moment)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_ISS_Moment, Value)
            NewDirtyCol(c_ISS_Moment)
        End Set
    End Property
    Public Property f_Issuer() As Integer
        Get
            Return MyBase.GetValue(c_Issuer)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Issuer, Value)
            NewDirtyCol(c_Issuer)
        End Set
    End Property
    Public Property f_Issuer_name() As String
        Get
            Return MyBase.GetValue(c_Issuer_name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Issuer_name, Value)
            NewDirtyCol(c_Issuer_name)
        End Set
    End Property
    Public Property f_Accepted() As Boolean
        Get
            Return MyBase.GetValue(c_Accepted)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.SetValue(c_Accepted, Value)
            NewDirtyCol(c_Accepted)
        End Set
    End Property
    Public Property f_Accepted_Moment() As Date
        Get
            Return MyBase.GetValue(c_Accepted_Moment)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Accepted_Moment, Value)
            NewDirtyCol(c_Accepted_Moment)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' All four constructors pass their arguments straight to the base class: nothing, a Long ID, a
    ''' DataRow, or an Op with an ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "Notice"
    ''' <summary>
    ''' Tells the people of the unit (HR_Adm.Prime_Bu_ID is the sheet's unit; the issuer left out) that this sheet's
    ''' parts went to plan line MW: a message (RALDATEC_Communication.Msg, stored with its readers) naming the work
    ''' centre, plan date and shift, the item made, the issuer and time, and one line a part issued on the sheet (item,
    ''' lot, quantity and unit, box). Returns the stored message's Op, or Nothing when there is no one to tell or storing
    ''' failed.
    ''' </summary>
    Public Function BroadCastIssuance(ByVal MW As t_MPI_WC) As Op
        ' Distinct over HR_ID and HR_Name collapses repeated HR_Adm rows for the same person into
        ' one reader. Ordering by HR_ID keeps the reader list in a fixed order.
        Dim dtR As DataTable = ERP_Sql.PTable("Select Distinct A.HR_ID, HR.HR_Name From HR_Adm As A Inner Join HR On HR.HR_ID=A.HR_ID " &
                                              "Where A.Prime_Bu_ID=@p0 And A.HR_ID<>@p1 Order By A.HR_ID", f_Bu_ID, f_Issuer)
        ' With no readers, nothing is built, saved or sent.
        If dtR.Rows.Count = 0 Then Return Nothing
        Dim Readers As New List(Of RALDATEC_Communication.t_MsgReader)
        For Each r As DataRow In dtR.Rows
            ' HR_ID is converted with CLng to fill the reader's Receiver, and HR_Name goes through
            ' DC.NotNull.
            Readers.Add(New RALDATEC_Communication.t_MsgReader With {.f_Receiver = CLng(r("HR_ID")), .f_ReceiverName = DC.NotNull(r("HR_Name"))})
        Next

        ' Either lookup may find no row. A missing work centre prints the bare WC_ID number
        ' instead of a name, and a missing item leaves out the production line of the text.
        Dim drW As DataRow = ERP_Sql.PRow("Select WC_Name From P_WC Where WC_ID=@p0", f_WC_ID)
        Dim drI As DataRow = ERP_Sql.PRow("Select Item, Item_Name From Item Where Item_ID=@p0", MW.f_Item_ID)
        Dim T As New System.Text.StringBuilder
        T.AppendLine("发料通知  发料单 " & f_MIS_ID)
        T.AppendLine("车间: " & If(drW Is Nothing, CStr(f_WC_ID), DC.NotNull(drW("WC_Name"))) &
                     "  计划日期: " & Format(MW.f_MPI_Date, "yyyy-MM-dd") & "  班次: " & DC.NotNull(MW.f_Shift_No))
        ' The planned quantity uses DC.FormatDot4, the same formatting as the issued quantities
        ' printed below.
        If drI IsNot Nothing Then T.AppendLine("生产: " & DC.NotNull(drI("Item")) & " " & DC.NotNull(drI("Item_Name")) & "  计划数量: " & DC.FormatDot4(MW.f_MPI_Quantity))
        T.AppendLine("发料: " & DC.NotNull(f_Issuer_name) & "  " & Format(f_ISS_Moment, "yyyy-MM-dd HH:mm"))
        ' The Left Join keeps issue lines whose Item_ID has no Item row, and their item code and
        ' name come out blank. Lines appear in MI_ID order.
        Dim dtL As DataTable = ERP_Sql.PTable("Select Item.Item, Item.Item_Name, I.LotNo, I.Qty, I.Unit, I.Box_Name, I.No From MPIWC_ISS As I " &
                                              "Left Join Item On Item.Item_ID=I.Item_ID Where I.MIS_ID=@p0 Order By I.MI_ID", f_MIS_ID)
        For Each r As DataRow In dtL.Rows
            ' The box part is added only when Box_Name is non-empty. For example, box "B1" with No
            ' 3 ends the line with "  B1 3". An empty Box_Name adds nothing, even when No holds a
            ' value.
            T.AppendLine(DC.NotNull(r("Item")) & " " & DC.NotNull(r("Item_Name")) & "  批次 " & DC.NotNull(r("LotNo")) & "  " &
                         DC.FormatDot4(r("Qty")) & " " & DC.NotNull(r("Unit")) &
                         If(DC.NotNull(r("Box_Name")) = "", "", "  " & DC.NotNull(r("Box_Name")) & " " & DC.NotNull(r("No"))))
        Next

        ' If ERP_RALDATEC.theRole is set, its HR_ID, IP and HR_Name become the sender. Otherwise
        ' the sheet's Issuer and Issuer_name are used with an empty IP.
        Dim Who As Role = ERP_RALDATEC.theRole
        Dim M As New RALDATEC_Communication.Msg(0, If(Who Is Nothing, CLng(f_Issuer), Who.HR_ID), If(Who Is Nothing, "", Who.IP),
                                                If(Who Is Nothing, DC.NotNull(f_Issuer_name), Who.HR_Name), Readers, "发料通知", False, False, Nothing)
        ' Msg_Text keeps the plain text. A RichTextBox, disposed by the Using block, converts the
        ' same text into the RTF stored in Msg.
        M.Msg_Text = T.ToString
        Using RTB As New RichTextBox
            RTB.Text = M.Msg_Text
            M.Msg = RTB.Rtf
        End Using
        ' Send is called only after OP_Save returns an Op, so a message that could not be stored
        ' is never sent.
        Dim mop As Op = M.OP_Save()
        If mop IsNot Nothing Then M.Send()
        Return mop
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_MPIWC_ISS_Sheet
        ''' <summary>
        ''' e_Accepted_Moment is 8, the last index of mCols' nine entries.
        ''' </summary>
        e_MIS_ID = 0
        e_Bu_ID
        e_WC_ID
        e_MPIWC_ID
        e_ISS_Moment
        e_Issuer
        e_Issuer_name
        e_Accepted
        e_Accepted_Moment
    End Enum
#End Region
End Class
