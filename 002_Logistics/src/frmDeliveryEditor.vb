' Builds a dialog that creates or edits one delivery record (t_Account_Delivery). Every
' constructor fills the lookup combo boxes first, then Bind_Object pairs each delivery field with
' a control, so Fill_Control_By_Object and Fill_Object_By_Control can copy values either way. The
' fm mode decides whether OK inserts or updates. Make_It_Creat_New turns a loaded delivery into a
' copy, and btnWiseUpdate_Click rewrites the tracking number's year and date parts from the
' delivery date.
Imports ERP
Public Class frmDeliveryEditor
    ''' <summary>
    ''' Starts as Add. Only the constructor taking a delivery sets Edit, and Make_It_Creat_New sets
    ''' Add again, so btnOK_Click runs exactly one of insert or update.
    ''' </summary>
    Private fm As DataControl.OP_Mode = DataControl.OP_Mode.Add
    Private _theDelivery As t_Account_Delivery
    Public Property theDelivery() As t_Account_Delivery
        Get
            Return _theDelivery
        End Get
        Set(ByVal value As t_Account_Delivery)
            _theDelivery = value
        End Set
    End Property

    Private _Ini_Company As Company
    Public Property Ini_Company() As Company
        Get
            Return _Ini_Company
        End Get
        Set(ByVal value As Company)
            _Ini_Company = value
            ' Selecting the company here can raise cboCompany_SelectedIndexChanged, which rebinds
            ' cboBu to that company's units.
            cboCompany.SelectedValue = _Ini_Company.ID
        End Set
    End Property

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        t_Company.Bind_Combobox_All_Company(Me.cboCompany)
        ' Called directly so cboBu is filled for whichever company is selected after binding; the
        ' handler ignores both arguments.
        cboCompany_SelectedIndexChanged(Nothing, Nothing)
        t_DT.Bind_Combobox_Delivery_Type(Me.cboDT)
        t_LC.Bind_Combobox_Logistics_Company(Me.cboLC)
        t_Awarehouse.Bind_ComboBox_AWarehouse(Me.cboAW)
        ' A blank delivery is bound so Add mode has an object for Fill_Object_By_Control to write
        ' into.
        theDelivery = New t_Account_Delivery
        Bind_Object()
        If ERP_RALDATEC.theRole IsNot Nothing Then
            txtEditor.Text = ERP_RALDATEC.theRole.HR_Name
        End If
        ' Setting index 0 on an empty cboBu throws; the error is swallowed and no unit is
        ' selected.
        Try
            cboBu.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New(Bu_ID As Int32)
        Me.New()
        ' The company is selected first so cboBu is rebound to its units before Bu_ID is looked up
        ' in that list.
        cboCompany.SelectedValue = ERP_RALDATEC.RALDATEC.GetBu(Bu_ID).Company.ID
        cboBu.SelectedValue = Bu_ID
    End Sub
    Public Sub New(mBu_ID As Int32, mCF_ID As Int64)
        Me.New()
        cboCompany.SelectedValue = ERP_RALDATEC.RALDATEC.GetBu(mBu_ID).Company.ID
        cboBu.SelectedValue = mBu_ID
        ' A zero or negative mCF_ID leaves the customer facility fields empty.
        If mCF_ID > 0 Then
            theDelivery.f_CF_ID = mCF_ID
            txtCF.Text = theDelivery.objCF_ID.f_CF_Chinese_Name
            txtCF_Address.Text = theDelivery.objCF_ID.f_CF_Address
        End If
    End Sub

    ''' <summary>
    ''' Pairs are registered on whatever theDelivery holds now. The edit constructor calls this
    ''' again after replacing the object, and ClearControlPair keeps repeated calls from stacking
    ''' pairs. Radio pairs take the button for True, then the one for False.
    ''' </summary>
    Public Sub Bind_Object()
        theDelivery.ClearControlPair()
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Delivery_Track_NO, txtTrackNo)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Delivery_Date, dtpDate)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Shiping_Date, dtpShipingDate)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.LoadTime, dtpLoadTime)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Sender_Company, cboCompany)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Sender_Bu, cboBu)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.IsMixedCompanyService, cbMixedCompanyService)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Sender_Remark, txtSenderRemark)
        theDelivery.Add_RadioButtonPair(t_Account_Delivery.en_Account_Delivery.IsAbroad, rbAbroadT, rbAbroadF)
        theDelivery.Add_RadioButtonPair(t_Account_Delivery.en_Account_Delivery.f_Mass, rbMassT, rbMassF)
        theDelivery.Add_RadioButtonPair(t_Account_Delivery.en_Account_Delivery.f_IsReplenishment, rbReplenishT, rbReplenishF)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Delivery_Type, cboDT)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Logistics_Company, cboLC)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.DC_NO, txtDCNo)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.ETA, txtETA)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.f_CheckNo, txtCheckNo)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Contract_No, txtContract_No)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.F_Driver, txtDriver)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.F_DriverTel, txtDriverTel)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.f_LicencePlateNo, txtLicencePlateNo)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.f_TruckLeft, cbTruckLeft)

        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Delivery_Remark, txtDeliveryRemark)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Customer_Facility_Address, txtCF_Address)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.IsMixedCustomer, cbMixedCustomer)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Receiver_Remark, txtReceiverRemark)
        theDelivery.Add_RadioButtonPair(t_Account_Delivery.en_Account_Delivery.Awarehouse_Receive_T_F, rbAWT, rbAWF)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Awarehouse_ID, Me.cboAW)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.f_Editor, txtEditor)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.FeeMethod, Me.cboFeeMethod)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Fee, Me.txtFee)
        theDelivery.Add_ControlPair(t_Account_Delivery.en_Account_Delivery.Arrive, Me.dtpArrive)
    End Sub


    ''' <summary>
    ''' Me.New binds a blank delivery first; it is then replaced by mD, rebound and copied into the
    ''' controls.
    ''' </summary>
    Public Sub New(mD As t_Account_Delivery)
        Me.New()
        fm = DataControl.OP_Mode.Edit
        theDelivery = mD
        Me.Bind_Object()
        Me.theDelivery.Fill_Control_By_Object()
        ' Only checks rbBackUp when the flag is set and never unchecks it, leaving the default
        ' choice otherwise.
        Get_IsBackUp()
        If theDelivery.objCF_ID IsNot Nothing Then
            Me.txtCF.Text = theDelivery.objCF_ID.f_CF_Chinese_Name
        End If

    End Sub

    ''' <summary>
    ''' Keeps every loaded value but returns to Add mode so OK inserts a new record. Resetting
    ''' dtpDate also moves dtpLoadTime through dtpDate_ValueChanged, and the tracking number is then
    ''' rewritten for the new date, with any error ignored.
    ''' </summary>
    Public Sub Make_It_Creat_New()
        fm = DataControl.OP_Mode.Add
        Me.Text = "复制物流服务"
        '清空出厂日期，船期，保留其他所有项。 
        dtpDate.Value = Today
        dtpShipingDate.Value = Today
        cbTruckLeft.Checked = False
        Try
            btnWiseUpdate_Click(Nothing, Nothing)
        Catch ex As Exception

        End Try

        txtTrackNo.Focus()
    End Sub

    Public Sub Get_IsBackUp()
        If theDelivery.f_IsBackUp Then
            rbBackUp.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Must run after Fill_Object_By_Control: a backup forces f_Mass to False, overriding the value
    ''' copied from rbMassT/rbMassF.
    ''' </summary>
    Public Sub Set_IsBackUp()
        theDelivery.f_IsBackUp = rbBackUp.Checked
        If rbBackUp.Checked Then theDelivery.f_Mass = False
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If Me.fm = DataControl.OP_Mode.Add Then
            OK_Insert()
        End If
        If Me.fm = DataControl.OP_Mode.Edit Then
            Ok_Update()
        End If
    End Sub

    ''' <summary>
    ''' Both insert and update refuse an empty or blank tracking number before touching the object.
    ''' </summary>
    Private Sub OK_Insert()
        If txtTrackNo.Text.Trim = "" Then
            MsgBox("必须填写公司内部跟踪号。建议格式: 公司代号(Y,F)+日期+序号")
            Exit Sub
        End If

        Me.theDelivery.Fill_Object_By_Control()
        Set_IsBackUp()
        ' The bound pickers copied full date-times; these lines store only the date part.
        theDelivery.f_Delivery_Date = dtpDate.Value.Date
        theDelivery.f_Shiping_Date = dtpShipingDate.Value.Date
        theDelivery.f_Arrive_Date = dtpArrive.Value.Date
        theDelivery.f_Done = False
        theDelivery.f_Part_Done = False
        ' Insert time comes from the database clock, not the local machine.
        theDelivery.f_Insert_Time = DataControl.DC.Get_Db_Now
        theDelivery.Insert()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Ok_Update()
        If txtTrackNo.Text.Trim = "" Then
            MsgBox("必须填写内部跟踪号。建议格式: 公司代号(Y,F)+日期+序号")
            Exit Sub
        End If
        Me.theDelivery.Fill_Object_By_Control()
        Set_IsBackUp()
        theDelivery.f_Delivery_Date = dtpDate.Value.Date
        theDelivery.f_Shiping_Date = dtpShipingDate.Value.Date
        theDelivery.f_Arrive_Date = dtpArrive.Value.Date
        theDelivery.Update()
        ' After the delivery is saved, every sheet already marked done gets the new arrival date,
        ' saved through Update_DirtyCols.
        For Each sht As t_Account_Delivery_Sheet In Me.theDelivery.GetListOfAccount_Delivery_Sheet
            If sht.f_Done Then
                sht.f_Arrive_Date = dtpArrive.Value.Date
                sht.Update_DirtyCols()
            End If
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK


    End Sub

    Private Sub btnSelectCF_Click(sender As Object, e As EventArgs) Handles btnSelectCF.Click
        ' The customer facility selector is filtered by the unit, so a unit must be chosen first.
        If cboBu.SelectedItem Is Nothing Then
            MsgBox("先选择发货车间。")
            Exit Sub
        End If
        Dim Bu_ID As Int32 = cboBu.SelectedValue
        Dim f As New ERP.frmSelectCustomerFacility(Bu_ID)
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            theDelivery.f_CF_ID = f.CF_ID
            ' objCF_ID is rebuilt from the chosen id so Show_CF shows the new facility's name and
            ' address.
            theDelivery.objCF_ID = New t_Customer_Facility(f.CF_ID)
            Show_CF()
        End If
    End Sub

    Private Sub Show_CF()
        If theDelivery.objCF_ID IsNot Nothing Then
            txtCF.Text = theDelivery.objCF_ID.f_CF_Chinese_Name
            txtCF_Address.Text = theDelivery.objCF_ID.f_CF_Address
        End If
    End Sub


    Private Sub cboCompany_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCompany.SelectedIndexChanged
        ' Rebinds only for a numeric SelectedValue, so Nothing or a non-numeric value during list
        ' binding leaves cboBu alone.
        If IsNumeric(cboCompany.SelectedValue) Then
            t_Bu.Bind_To_ComboBox(Me.cboBu, cboCompany.SelectedValue, False)
        End If
    End Sub


    Private Sub dtpDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpDate.ValueChanged
        ' Load time follows the delivery date, including changes made in code.
        dtpLoadTime.Value = dtpDate.Value
    End Sub

    Private Sub btnWiseUpdate_Click(sender As Object, e As EventArgs) Handles btnWiseUpdate.Click
        ' Expected form is prefix-MMDD-sequence, as in the sample beside it.
        Dim TrackNo As String = txtTrackNo.Text ' 2112-0818-1123
        If TrackNo = "" Then Exit Sub
        ' Two-digit year, assuming years 2000 to 2099; for 2025 old_Year is "25" and new_Year
        ' "24".
        Dim mYear As Int32 = (Today.Year - 2000)
        Dim old_Year As String = mYear.ToString
        Dim newYear As Int32 = (DateAdd(DateInterval.Year, -1, Today).Year)
        Dim new_Year As String = (newYear - 2000)
        ' Rolls the two-digit year back one year, only when the prefix holds this year and the
        ' ship date falls in last year. Example: today 2025, dtpDate 2024, "2512-0818-1123"
        ' becomes "2412-0818-1123". Only the first match, which lies in the prefix, is
        ' replaced.
        If TrackNo.Substring(0, Math.Min(5, TrackNo.Length)).Contains(old_Year) Then ''替换年份
            If dtpDate.Value.Year = newYear Then
                Dim yearPos As Int32 = TrackNo.IndexOf(old_Year)
                TrackNo = TrackNo.Substring(0, yearPos) & new_Year & TrackNo.Substring(yearPos + old_Year.Length)
            End If
        End If
        Dim Mon As String
        Dim Day As String
        ' With no dash, only the year replacement above is applied.
        Dim barPos As Int32 = TrackNo.IndexOf("-")
        If barPos < 0 Then
            txtTrackNo.Text = TrackNo
            Exit Sub
        End If
        ' Month and day become strings and are padded to two digits; for 5 March, stringDate is
        ' "-0305".
        Mon = dtpDate.Value.Date.Month
        Day = dtpDate.Value.Date.Day()
        If Mon.Length = 1 Then Mon = "0" & Mon
        If Day.Length = 1 Then Day = "0" & Day
        Dim stringDate As String = "-" & Mon & Day
        Dim IndexLoc As Int32 = TrackNo.IndexOf("-", barPos + 1) '查找第二横杠
        If IndexLoc < 0 Then ' 没有第二横杠
            ' One dash: "2412-1123" with barPos 4 becomes "2412" + "-0305" + "-1123" =
            ' "2412-0305-1123", inserting the date before the sequence.
            TrackNo = TrackNo.Substring(0, barPos) & stringDate & TrackNo.Substring(barPos)
            txtTrackNo.Text = TrackNo
            Exit Sub
        End If
        'Have two '-'
        TrackNo = TrackNo.Substring(0, barPos) & stringDate & TrackNo.Substring(IndexLoc)
        txtTrackNo.Text = TrackNo

    End Sub
End Class
