' Builds incoming-material labels on the C1FlexGrid fgPrint and sends them to a label printer.
' Each label is laid out as a small grid: the QR image sits in a merged cell of column 1 and the
' field captions and values fill the cells beside it. PrintCase picks one of four flows: a single
' record label, a batch walked through ListOfDII, numbered package labels, or V2 multi-level box
' labels. In the V2 flow, names and quantities come from an item box style record. DII, IBS,
' dtList, Box_Level and the 1-based Index are shared by the navigation, generation and print
' routines, and the layout code reads Index directly. For V2, DII_ID must be set and
' Ini_DII_Package_Label_Data run before any label is generated.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports C1.Win.C1BarCode
Imports DataControl
Imports C1_Common.CCommon

Public Class ucBarcodePrint
    ''' <summary>
    ''' Printer margin offset in hundredths of an inch. SetUp_Print subtracts it from the centering
    ''' margins, and Get_Size_Info shows it in centimetres.
    ''' </summary>
    Dim MaginsDefault As Integer = 1


#Region "      Property  "

    ''' <summary>
    ''' Selected print mode. Every Select Case in the navigation and print handlers branches on it,
    ''' and PrintDII sets it directly.
    ''' </summary>
    Private mbpc As BarcodePrintCase
    Public Property PrintCase() As BarcodePrintCase
        Get
            Return mbpc
        End Get
        Set(ByVal value As BarcodePrintCase)
            mbpc = value
        End Set
    End Property

    Public Property PrintLabel() As String
        Get
            Return lblPrintType.Text
        End Get
        Set(ByVal value As String)
            lblPrintType.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Record ID that Ini_DII_Package_Label_Data loads from. Zero means there is no record.
    ''' </summary>
    Private _DII_ID As Long
    Public Property DII_ID() As Long
        Get
            Return _DII_ID
        End Get
        Set(ByVal Ival As Long)
            ' A changed ID drops the cached record and greys out the buttons, so stale labels
            ' cannot be printed until the data is reloaded. Assigning the same ID keeps the cache.
            If Ival <> _DII_ID Then
                SetControlsAvailable(False)
                _Di = Nothing
            End If
            _DII_ID = Ival
        End Set
    End Property

    ''' <summary>
    ''' Cached income record used by every label builder. The DII property and the DII_ID setter
    ''' both replace it.
    ''' </summary>
    Dim _Di As ERP.t_DS_Item_Income
    Public Property DII() As ERP.t_DS_Item_Income
        Get
            Return _Di
        End Get
        Set(ByVal Ival As ERP.t_DS_Item_Income)
            _Di = Ival
        End Set
    End Property

    ''' <summary>
    ''' Enables or disables every generate, navigate and print button together. It also clears the
    ''' grid back to just its header row, so any label left on screen is discarded either way.
    ''' </summary>
    Private Sub SetControlsAvailable(v As Boolean)
        tsbGenerateLevelOneTag.Enabled = v
        tsbGenerateLevelTwoTag.Enabled = v
        tsbGenerateLevelThreeTag.Enabled = v
        tsbFirst.Enabled = v
        tsbPre.Enabled = v
        tsbNext.Enabled = v
        tsbLast.Enabled = v
        tsbPreview.Enabled = v
        tsbPrintPage.Enabled = v
        tsbPrintAll.Enabled = v
        fgPrint.Clear()
        fgPrint.Rows.Count = 1
    End Sub

    ''' <summary>
    ''' Box style record for the current DII. It is loaded only when the record's f_IBS_ID is
    ''' positive, and the V2 label builders exit when it is Nothing.
    ''' </summary>
    Dim IBS As ERP.t_Item_Box_Style
    ''' <summary>
    ''' Per-package quantity rows. They are loaded only for box style 5 and read by Get_DII_Label_PQ
    ''' as row N-1.
    ''' </summary>
    Dim dtList As DataTable
    ''' <summary>
    ''' Loads the record for _DII_ID together with its version, item, company and BU objects, which
    ''' the label layouts later read through objIV_ID and the other object properties. Reloading
    ''' happens only when there is no cached record or the cached one has a different ID, so
    ''' repeated calls with the same ID are no-ops.
    ''' </summary>
    Public Sub Ini_DII_Package_Label_Data()
        If _DII_ID = 0 Then _Di = Nothing : Exit Sub
        ' And binds tighter than OrElse, so this reads (ID>0 And no cache) OrElse (ID>0 And cached
        ' ID differs). When the cache is Nothing the first half is true, so _Di.IDValue is never
        ' evaluated.
        If _DII_ID > 0 And _Di Is Nothing OrElse _DII_ID > 0 And _DII_ID <> _Di.IDValue Then

            _Di = New ERP.t_DS_Item_Income
            _Di.DC_Create(_DII_ID)

            ' Without a box style the method stops here, after enabling only the level-one button.
            ' GenerateLevelOneTag then falls back to the old single-layout label because f_IBS_ID
            ' is not positive.
            If _Di.f_IBS_ID > 0 Then
                IBS = New t_Item_Box_Style
                IBS.DC_Create(_Di.f_IBS_ID)
            Else
                tsbGenerateLevelOneTag.Enabled = True

                Exit Sub

            End If
            Dim VRD As New ERP.t_Item_Version
            VRD.DC_Create(_Di.f_IV_ID)

            _Di.objIV_ID = VRD
            Dim Im As New t_Item
            Im.DC_Create(_Di.f_Item_ID)
            _Di.objItem_ID = Im
            Dim Co As New t_Company
            Co.DC_Create(_Di.f_Company_ID)
            _Di.objCompany_ID = Co

            Dim bu As New ERP.t_Bu
            bu.DC_Create(_Di.f_Bu_ID)
            _Di.objBu_ID = bu

            If _Di.f_IBS_ID = 5 Then
                dtList = DC.GetTable("Select * From DS_Item_Income_List Where DSII_ID=" & _Di.IDValue & " Order By No", True)
            End If

            If IBS Is Nothing Then
                Me.Enabled = False
            Else
                ' Level buttons follow the style's layer count. One layer hides levels two and
                ' three, two layers hides level three, and any other count shows both.
                Me.Enabled = True
                '1层 4  2层 3 3层 2
                If IBS.f_IBS_Layer = 1 Then
                    tsbGenerateLevelTwoTag.Visible = False
                    tsbGenerateLevelThreeTag.Visible = False
                ElseIf IBS.f_IBS_Layer = 2 Then
                    tsbGenerateLevelTwoTag.Visible = True
                    tsbGenerateLevelThreeTag.Visible = False
                Else
                    tsbGenerateLevelTwoTag.Visible = True

                    tsbGenerateLevelThreeTag.Visible = True
                End If
            End If
            '1层 4  2层 3 3层 2
            Dim StrPG As String = ""
            ' The package description from the record replaces the mode caption in lblPrintType.
            StrPG = DII.Get_Package_Info(IBS)
            lblPrintType.Text = StrPG

            fgPrint.Clear()
            ' Clears the grid and re-enables the buttons, so each fresh load starts with an empty
            ' label area.
            SetControlsAvailable(True)
        End If
    End Sub
    ''' <summary>
    ''' IDs for batch record printing. Index is a 1-based position in this list, so entry Index-1 is
    ''' the current record.
    ''' </summary>
    Public Property ListOfDII As List(Of Long)

    ''' <summary>
    ''' Starts level-three labelling at position 1 by resetting Index and the From box, then builds
    ''' the first label. The quantity is taken from Get_DII_Label_PQ at level 3.
    ''' </summary>
    Public Sub Generage_Tag_LastLevel()
        Index = 1
        txtPrintFrom.Text = 1
        Select Case mbpc
            Case BarcodePrintCase.来料包装标签打印_V2
                If DII Is Nothing OrElse IBS Is Nothing Then Exit Sub
                Dim IBS_Name As String = Get_DII_Label_PackageName(IBS, 3)
                Dim theQ As Decimal = Get_DII_Label_PQ(DII, IBS, 3, Index, dtList)
                Generate_Barcode_DII_Package_V2(DII, IBS_Name, theQ)
            Case Else

        End Select
    End Sub
    Public Sub Generate_Tag_LastLevel(I As Integer)
        Select Case mbpc
            Case BarcodePrintCase.来料包装标签打印_V2
                If DII Is Nothing OrElse IBS Is Nothing Then Exit Sub
                Dim IBS_Name As String = Get_DII_Label_PackageName(IBS, 3)
                Dim theQ As Decimal = Get_DII_Label_PQ(DII, IBS, 3, I, dtList)
                If Index > DII.f_IBS_N2 Then
                    IBS_Name = "散包"
                    theQ = DII.f_Discrete_Qty
                End If
                Generate_Barcode_DII_Package_V2(DII, IBS_Name, theQ)
            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' Builds the level-two label at position I. Positions beyond f_IBS_N1 switch to the "散包" name
    ''' and f_Discrete_Qty. For example, with f_IBS_N1 = 4, Index 5 prints the discrete quantity.
    ''' </summary>
    Public Sub Generate_Tag_SecondLevel(I As Integer)
        Select Case mbpc
            Case BarcodePrintCase.来料包装标签打印_V2
                If DII Is Nothing OrElse IBS Is Nothing Then Exit Sub
                Dim IBS_Name As String = Get_DII_Label_PackageName(IBS, 2)
                Dim theQ As Decimal = Get_DII_Label_PQ(DII, IBS, 2, I, dtList)
                If Index > DII.f_IBS_N1 Then
                    IBS_Name = "散包"
                    theQ = DII.f_Discrete_Qty
                End If
                Generate_Barcode_DII_Package_V2(DII, IBS_Name, theQ)

            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Resets Index and the From box to 1 and builds the first top-level label. Because Index is 1
    ''' here, the "散包" branch applies only when f_DII_Package_Qty is below 1.
    ''' </summary>
    Public Sub Generate_Tag_TopLevel()
        Index = 1
        txtPrintFrom.Text = 1
        Select Case mbpc
            Case BarcodePrintCase.来料包装标签打印_V2
                If DII Is Nothing OrElse IBS Is Nothing Then Exit Sub
                Dim IBS_Name As String = Get_DII_Label_PackageName(IBS, 1)
                Dim theQ As Decimal = Get_DII_Label_PQ(DII, IBS, 1, Index, dtList)
                If Index > DII.f_DII_Package_Qty Then
                    IBS_Name = "散包"
                    theQ = DII.f_Discrete_Qty
                End If
                Generate_Barcode_DII_Package_V2(DII, IBS_Name, theQ)

            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' Builds the top-level label for position I, with no discrete-package substitution.
    ''' </summary>
    Public Sub Generate_Tag_TopLevel(I As Integer)
        Select Case mbpc
            Case BarcodePrintCase.来料包装标签打印_V2
                If DII Is Nothing OrElse IBS Is Nothing Then Exit Sub
                Dim IBS_Name As String = Get_DII_Label_PackageName(IBS, 1)
                Dim theQ As Decimal = Get_DII_Label_PQ(DII, IBS, 1, I, dtList)
                Generate_Barcode_DII_Package_V2(DII, IBS_Name, theQ)

            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Current 1-based label or record position. Navigation and print loops set it before each
    ''' label is built.
    ''' </summary>
    Private _Index As Integer = 1
    Public Property Index() As Integer
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property
#End Region
#Region "初始化标签中的时候"
    ''' <summary>
    ''' Hides the package-label controls for the single-record mode. SetupButtonForPrintPackageLabel
    ''' reverses this.
    ''' </summary>
    Sub SetupButtonForPrintDII()

        tsbGenerateLevelOneTag.Visible = False
        tsbGenerateLevelTwoTag.Visible = False
        tsbGenerateLevelThreeTag.Visible = False
        tsbFirst.Visible = False
        tsbPre.Visible = False
        tsbNext.Visible = False
        tsbLast.Visible = False
        lblIndex.Visible = False
        tsbPrintAll.Visible = False
    End Sub

#End Region
#Region " 生成二维码 "
    ''' <summary>
    ''' Lays out the record label: eight 18-pixel rows under header row 0 and three data columns
    ''' after fixed column 0. The header row and fixed column are hidden while printing, so only
    ''' rows 1-8 and columns 1-3 appear on paper.
    ''' </summary>
    Public Sub Generate_Barcode_DII(ByVal DI As ERP.t_DS_Item_Income)
        ' Shrinking to one row and one column leaves only the header row and fixed column, so the
        ' columns and rows added below always start at index 1.
        fgPrint.Cols.Count = 1 : fgPrint.Rows.Count = 1

        cfg_Add_Column(fgPrint, "Barcode", "System.String", 60)
        cfg_Add_Column(fgPrint, "Col", "System.String", 30)
        cfg_Add_Column(fgPrint, "Item", "System.String", 100)

        fgPrint.AllowMerging = AllowMergingEnum.Custom
        fgPrint.MergedRanges.Clear()
        Dim cr As CellRange, RH As Integer = 18


        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH

        Dim VRD As t_Item_Version = DII.objIV_ID
        Dim Im As t_Item = DII.objItem_ID
        'Merge And Show Version
        cr = fgPrint.GetCellRange(2, 1, 7, 1)
        ' Rows 2-7 of column 1 become one borderless cell that holds the QR image placed at its
        ' top-left cell (2,1).
        fgPrint.MergedRanges.Add(cr)
        cr.Style = fgPrint.Styles("Noborder")
        ' The QR text comes from the DI argument while the text rows read the DII property. Every
        ' caller passes DII itself.
        Dim QR As String = RaldatecBarcode.Code_DII(DI)
        cQR.Text = QR
        'Set Cell Image
        fgPrint.SetCellImage(2, 1, cQR.Image)
        fgPrint(2, 2) = "供应商"
        fgPrint(3, 2) = "日期" : fgPrint(4, 2) = "Item_ID" : fgPrint(5, 2) = "名称" : fgPrint(6, 2) = "物料编码" : fgPrint(7, 2) = "批次:数量"

        ' Commit_To_Check runs before Get_Commit_To_Check_Info is read into the merged top row.
        DII.Commit_To_Check()
        'Merge And Show Company , BU
        cr = fgPrint.GetCellRange(1, 1, 1, 3)
        ' Row 1 spans all three columns, right-aligned, for the check info. Row 8 below does the
        ' same for the company/BU text.
        fgPrint.MergedRanges.Add(cr)
        cr.Style = fgPrint.Styles("RightAlignment")
        fgPrint(1, 1) = DII.Get_Commit_To_Check_Info
        fgPrint(2, 3) = DII.f_Supplier_ID & " " & DII.f_Supplier_Name
        fgPrint(3, 3) = DII.f_DII_Date.ToShortDateString
        fgPrint(4, 3) = Im.f_Item_ID
        fgPrint(5, 3) = Im.f_Item_Name & " " & Im.f_Item_Spec2
        fgPrint(6, 3) = Im.f_Item & " " & VRD.f_Item_Version
        fgPrint(7, 3) = DII.f_DII_LotNo & " : " & DC.FormatDot4(DII.f_DII_Qty) & "" & DII.f_DII_Unit

        cr = fgPrint.GetCellRange(8, 1, 8, 3)
        cr.Style = fgPrint.Styles("RightAlignment")
        fgPrint.MergedRanges.Add(cr)
        fgPrint(8, 1) = DII.Get_Com_Bu_Info

        ' Column widths come from content after all cells are filled. The PrintDocument fetched
        ' below is not used further in this method.
        fgPrint.AutoSizeCols()
        Dim PD As System.Drawing.Printing.PrintDocument = fgPrint.PrintParameters.PrintDocument

    End Sub
#End Region

#Region " 生成二维码 "
    ''' <summary>
    '''除了第一行是2行以外，其他的都是1行
    ''' </summary>
    ''' <param name="DI"></param>
    ''' <param name="N"></param>
    ''' <remarks></remarks>
    Private Sub Generate_Barcode_DII_Package(ByVal DI As ERP.t_DS_Item_Income, N As Integer)
        ' Lays out the numbered package label. Row 1 is double height and holds "合 格" in the Pass
        ' style, rows 2-7 of column 1 hold the QR, and row 7 shows "No. N/f_DII_Package_Qty". The
        ' QR and single-package quantity read Index rather than N, so callers set Index = N first.
        fgPrint.Cols.Count = 1 : fgPrint.Rows.Count = 1

        cfg_Add_Column(fgPrint, "Barcode", "System.String", 100)
        cfg_Add_Column(fgPrint, "Col", "System.String", 30)
        cfg_Add_Column(fgPrint, "Item", "System.String", 100)

        fgPrint.AllowMerging = AllowMergingEnum.Custom
        fgPrint.MergedRanges.Clear()
        Dim cr As CellRange, RH As Integer = 18


        fgPrint.Rows.Add().Height = RH * 2
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        ' R1 and R2 are grid rows 5 and 6, holding the item code/version and the lot:quantity
        ' text. Only these two rows may grow in DoubleRowHeight.
        Dim R1 As Row = fgPrint.Rows.Add()
        R1.Height = RH
        Dim R2 As Row = fgPrint.Rows.Add()
        R2.Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH

        Dim VRD As t_Item_Version = DII.objIV_ID
        Dim Im As t_Item = DII.objItem_ID

        fgPrint(1, 1) = "合 格" : fgPrint.SetCellStyle(1, 1, "Pass")

        'Merge And Show Version
        cr = fgPrint.GetCellRange(2, 1, 7, 1)
        ' The merged QR cell spans rows 2-7. Row 1 keeps the pass mark and row 8 the company/BU
        ' line.
        fgPrint.MergedRanges.Add(cr)
        cr.Style = fgPrint.Styles("Noborder")
        Dim QR As String = RaldatecBarcode.Code_DII_Package_V1(DII, Index)
        cQR.Text = QR
        'Set Cell Image
        fgPrint.SetCellImage(2, 1, cQR.Image)
        fgPrint(1, 2) = "供应商"
        fgPrint(2, 2) = "日期" : fgPrint(3, 2) = "Item_ID" : fgPrint(4, 2) = "名称" : fgPrint(5, 2) = "物料编码" : fgPrint(6, 2) = "批次:数量" : fgPrint(7, 2) = "包装:数量"

        fgPrint(1, 3) = DII.f_Supplier_ID & " " & DII.f_Supplier_Name
        fgPrint(2, 3) = DII.f_DII_Date.ToShortDateString
        fgPrint(3, 3) = Im.f_Item_ID
        fgPrint(4, 3) = Im.f_Item_Name & " " & Im.f_Item_Spec2
        fgPrint(5, 3) = Im.f_Item & " " & VRD.f_Item_Version
        fgPrint(6, 3) = DII.f_DII_LotNo & " : " & DC.FormatDot4(DII.f_DII_Qty) & "" & DII.f_DII_Unit

        ' For example, N=3 with f_DII_Package_Qty=10 shows "No. 3/10 : " followed by the
        ' single-package quantity and unit.
        fgPrint(7, 3) = "No. " & N & "/" & DII.f_DII_Package_Qty & " : " & DC.FormatDot10(DII.Get_Single_Package_Qty(Index)) & "" & DII.f_DII_Unit
        cr = fgPrint.GetCellRange(8, 1, 8, 3)
        cr.Style = fgPrint.Styles("RightAlignment")
        fgPrint.MergedRanges.Add(cr)
        fgPrint(8, 1) = DII.Get_Com_Bu_Info

        fgPrint.AutoSizeCols()
        ' Six extra pixels widen the QR column after autosizing. DoubleRowHeight then reflows
        ' column 3 to fit the paper.
        fgPrint.Cols(1).Width += 6
        DoubleRowHeight(RH, 3, R1, R2)

    End Sub

    ''' <summary>
    ''' Maps a box level to its package name. One-layer styles always return f_Layer1, two-layer
    ''' styles return "" above level 2, and any other layer count returns f_Layer3 for levels above
    ''' 2.
    ''' </summary>
    Private Function Get_DII_Label_PackageName(IBS As t_Item_Box_Style, IBS_Level As Integer) As String
        '1层 4  2层 3 3层 2

        If IBS.f_IBS_Layer = 1 Then
            If IBS.f_IBS_ID = 1 Then
                Return IBS.f_Layer1
            Else
                Return IBS.f_Layer1
            End If
        ElseIf IBS.f_IBS_Layer = 2 Then
            If IBS_Level = 1 Then
                Return IBS.f_Layer1
            ElseIf IBS_Level = 2 Then
                Return IBS.f_Layer2
            Else
                Return ""
            End If
        Else
            If IBS_Level = 1 Then
                Return IBS.f_Layer1
            ElseIf IBS_Level = 2 Then
                Return IBS.f_Layer2
            Else
                Return IBS.f_Layer3
            End If
        End If
    End Function

    ''' <summary>
    ''' Quantity per label at a box level, with N the 1-based label position. One-layer style 1 uses
    ''' the total, other one-layer styles read EachQty from dtList row N-1, and a two-layer style's
    ''' level 2 is f_IBS_N2. In other styles level 2 is N2*N3, so N2=10 and N3=5 give 50 per
    ''' level-two label and 5 per level-three label.
    ''' </summary>
    Private Function Get_DII_Label_PQ(DI As ERP.t_DS_Item_Income, IBS As t_Item_Box_Style, IBS_Level As Integer, N As Integer, Optional dtList As DataTable = Nothing) As Decimal
        If IBS.f_IBS_Layer = 1 Then
            If IBS.f_IBS_ID = 1 Then
                Return DI.f_IBS_Total_Qty
            Else
                ' dtList is filled only for style 5, and N must lie within its row count.
                Return dtList.Rows(N - 1)("EachQty")
            End If
        ElseIf IBS.f_IBS_Layer = 2 Then
            If IBS_Level = 1 Then
                Return DI.f_IBS_Total_Qty
            ElseIf IBS_Level = 2 Then
                Return DI.f_IBS_N2
            Else
                Return 0
            End If
        Else
            If IBS_Level = 1 Then
                Return DI.f_IBS_Total_Qty
            ElseIf IBS_Level = 2 Then
                Return DI.f_IBS_N2 * DI.f_IBS_N3
            Else
                Return DI.f_IBS_N3
            End If
        End If
    End Function
#End Region
#Region " 生成二维码 "

    ''' <summary>
    ''' Single-layout package label used when the record has no box style. The QR comes from
    ''' Code_DII_Package_V2, and rows 2-8 of column 1 are merged for it. Row 7 shows
    ''' f_DII_SingleQty, and row 8 merges only columns 2-3 for the company/BU text.
    ''' </summary>
    Private Sub Generate_Barcode_DII_Package_V2_Old(ByVal DI As ERP.t_DS_Item_Income)
        fgPrint.Cols.Count = 1 : fgPrint.Rows.Count = 1

        cfg_Add_Column(fgPrint, "Barcode", "System.String", 100)
        cfg_Add_Column(fgPrint, "Col", "System.String", 50)
        cfg_Add_Column(fgPrint, "Item", "System.String", 100)

        fgPrint.AllowMerging = AllowMergingEnum.Custom
        fgPrint.MergedRanges.Clear()
        Dim cr As CellRange, RH As Integer = 18


        fgPrint.Rows.Add().Height = RH * 2
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH

        Dim VRD As t_Item_Version = DI.objIV_ID
        Dim Im As t_Item = DI.objItem_ID

        fgPrint(1, 1) = "合 格" : fgPrint.SetCellStyle(1, 1, "Pass")

        'Merge And Show Version
        cr = fgPrint.GetCellRange(2, 1, 8, 1)
        ' The QR cell here spans rows 2-8, one row further than in the V2 layout.
        fgPrint.MergedRanges.Add(cr)
        cr.Style = fgPrint.Styles("Noborder")
        Dim QR As String = RaldatecBarcode.Code_DII_Package_V2(DII)
        cQR.Text = QR
        'Set Cell Image
        fgPrint.SetCellImage(2, 1, cQR.Image)
        fgPrint(1, 2) = "供应商"
        fgPrint(2, 2) = "日期" : fgPrint(3, 2) = "Item_ID" : fgPrint(4, 2) = "名称" : fgPrint(5, 2) = "图号" : fgPrint(6, 2) = "批次" : fgPrint(7, 2) = "数量"

        fgPrint(1, 3) = DII.f_Supplier_ID & " " & DII.f_Supplier_Name
        fgPrint(2, 3) = DII.f_DII_Date.ToShortDateString
        fgPrint(3, 3) = Im.f_Item_ID
        fgPrint(4, 3) = Im.f_Item_Name & " " & Im.f_Item_Spec2
        fgPrint(5, 3) = Im.f_Item_DrawNo & " " & VRD.f_Item_Version
        fgPrint(6, 3) = DII.f_DII_LotNo
        fgPrint(7, 3) = DC.FormatDot10(DII.f_DII_SingleQty) & DII.f_DII_Unit

        cr = fgPrint.GetCellRange(8, 2, 8, 3)
        cr.Style = fgPrint.Styles("RightAlignment")
        fgPrint.MergedRanges.Add(cr)

        fgPrint(8, 2) = DII.Get_Com_Bu_Info

        fgPrint.AutoSizeCols()

        ' Column 1 gets 10 extra pixels and the caption column is pinned at 50 after autosizing.
        fgPrint.Cols(1).Width += 10
        fgPrint.Cols(2).Width = 50

    End Sub

    ''' <summary>
    ''' V2 box label for a given package name and quantity. Code_DII_Package_V8 puts theQ into the
    ''' QR, so each level's quantity is encoded. Row 8 column 1 shows the package name centred, and
    ''' the company/BU text spans columns 2-3.
    ''' </summary>
    Private Sub Generate_Barcode_DII_Package_V2(ByVal DI As ERP.t_DS_Item_Income, IBS_Name As String, theQ As Decimal)
        fgPrint.Cols.Count = 1 : fgPrint.Rows.Count = 1

        cfg_Add_Column(fgPrint, "Barcode", "System.String", 100)
        cfg_Add_Column(fgPrint, "Col", "System.String", 50)
        cfg_Add_Column(fgPrint, "Item", "System.String", 100)

        fgPrint.AllowMerging = AllowMergingEnum.Custom
        fgPrint.MergedRanges.Clear()
        Dim cr As CellRange, RH As Integer = 18


        fgPrint.Rows.Add().Height = RH * 2
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH
        fgPrint.Rows.Add().Height = RH

        Dim VRD As t_Item_Version = DI.objIV_ID
        Dim Im As t_Item = DI.objItem_ID

        fgPrint(1, 1) = "合 格" : fgPrint.SetCellStyle(1, 1, "Pass")

        'Merge And Show Version
        cr = fgPrint.GetCellRange(2, 1, 7, 1)
        ' QR cell covers rows 2-7, leaving row 8 column 1 free for the package name.
        fgPrint.MergedRanges.Add(cr)
        cr.Style = fgPrint.Styles("Noborder")
        Dim QR As String = RaldatecBarcode.Code_DII_Package_V8(DII, theQ)
        cQR.Text = QR
        'Set Cell Image
        fgPrint.SetCellImage(2, 1, cQR.Image)
        fgPrint(1, 2) = "供应商"
        fgPrint(2, 2) = "日期" : fgPrint(3, 2) = "Item_ID" : fgPrint(4, 2) = "名称" : fgPrint(5, 2) = "图号" : fgPrint(6, 2) = "批次" : fgPrint(7, 2) = "数量"

        fgPrint(1, 3) = DII.f_Supplier_ID & " " & DII.f_Supplier_Name
        fgPrint(2, 3) = DII.f_DII_Date.ToShortDateString
        fgPrint(3, 3) = Im.f_Item_ID
        fgPrint(4, 3) = Im.f_Item_Name & " " & Im.f_Item_Spec2
        fgPrint(5, 3) = Im.f_Item_DrawNo & " " & VRD.f_Item_Version
        fgPrint(6, 3) = DII.f_DII_LotNo
        ' Numbered labels append " No." and the current Index. The "散包" label shows only quantity,
        ' unit and name.
        If IBS_Name <> "散包" Then
            fgPrint(7, 3) = DC.FormatDot10(theQ) & DII.f_DII_Unit & " @" & IBS_Name & " No." & Index
        Else
            fgPrint(7, 3) = DC.FormatDot10(theQ) & DII.f_DII_Unit & " @" & IBS_Name
        End If
        fgPrint(8, 1) = IBS_Name
        fgPrint.SetCellStyle(8, 1, "TextCenter")

        cr = fgPrint.GetCellRange(8, 2, 8, 3)
        cr.Style = fgPrint.Styles("RightAlignment")
        fgPrint.MergedRanges.Add(cr)

        fgPrint(8, 2) = DII.Get_Com_Bu_Info

        fgPrint.AutoSizeCols()
        fgPrint.Cols(1).Width += 10
        fgPrint.Cols(2).Width = 50

    End Sub

    ''' <summary>
    ''' Grows chosen rows to double height when the grid is wider than the paper. TotalWidth is the
    ''' paper width minus every data column except ResizableCol, for example 400 - 110 - 50 = 240.
    ''' Each listed row whose ResizableCol text measures wider than that becomes two rows high, and
    ''' ResizableCol is then narrowed to TotalWidth.
    ''' </summary>
    Private Sub DoubleRowHeight(ByVal DefaultRowHeight As Integer, ByVal ResizableCol As Integer, ByVal ParamArray R() As C1.Win.C1FlexGrid.Row)
        Dim PD As System.Drawing.Printing.PrintDocument = fgPrint.PrintParameters.PrintDocument
        Dim TotalWidth As Integer = PD.DefaultPageSettings.PaperSize.Width
        For I As Integer = 1 To fgPrint.Cols.Count - 1
            If I <> ResizableCol Then TotalWidth -= fgPrint.Cols(I).Width
        Next
        'If contents too wide, change the row height to 2X and reset the width of specified column
        If GetGridContentWidth() > PD.DefaultPageSettings.PaperSize.Width Then
            ' Text is measured with the grid font on this control's graphics. The Graphics object
            ' is disposed after the loop.
            Dim g As Graphics = Graphics.FromHwnd(Me.Handle)
            'Double the height of the rows
            For I As Integer = 0 To R.Count - 1
                If g.MeasureString(R(I).Item(ResizableCol), Me.fgPrint.Font).Width > TotalWidth Then
                    R(I).Height = DefaultRowHeight * 2
                End If
            Next

            ' The column is narrowed only when content overflows the paper. Otherwise widths stay
            ' as autosized.
            g.Dispose()
            ' resize supplier column to blank column's width
            fgPrint.Cols(ResizableCol).Width = TotalWidth
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Detaches any data source from the grid.
    ''' </summary>
    Private Sub Ini_Nothing()
        fgPrint.DataSource = Nothing
    End Sub

    Private Sub Ini_DII()
        If DII Is Nothing Then Ini_Nothing() : Exit Sub

    End Sub


    ''' <summary>
    ''' Switches to single-record mode and stores the record. Nothing is generated until a generate
    ''' or print action runs.
    ''' </summary>
    Public Sub PrintDII(D As ERP.t_DS_Item_Income)
        mbpc = BarcodePrintCase.来料记录打印_DII
        DII = D
    End Sub
    ''' <summary>
    ''' Steps back one position in the current mode. Batch mode reloads the record at list entry
    ''' Index-1, and package mode stops at 1. In V2 mode only the branch for the current Box_Level
    ''' can match, so at most one label is built, and the counter text is refreshed.
    ''' </summary>
    Private Sub tsbPre_Click(sender As System.Object, e As System.EventArgs) Handles tsbPre.Click
        If DII Is Nothing Then Exit Sub
        Select Case mbpc
            Case BarcodePrintCase.来料记录打印_DII
            Case BarcodePrintCase.来料记录打印_DII_批量
                If Index > 1 Then
                    Index -= 1
                    DII = New t_DS_Item_Income(ListOfDII(Index - 1))
                    Generate_Barcode_DII(DII)
                End If
            Case BarcodePrintCase.来料包装标签打印
                If DII Is Nothing OrElse Index <= 1 Then Exit Sub

                Index -= 1
                Generate_Barcode_DII_Package(DII, Index)
            Case BarcodePrintCase.来料包装标签打印_V2
                If Box_Level = 1 AndAlso Index > 1 Then
                    Index -= 1
                    Generate_Label(Box_Level, Index)
                End If
                If Box_Level = 2 AndAlso Index > 1 Then
                    Index -= 1
                    Generate_Label(Box_Level, Index)
                End If
                If Box_Level = 3 AndAlso Index > 1 Then
                    Index -= 1
                    Generate_Label(Box_Level, Index)
                End If
                Set_Index_Text()
        End Select
    End Sub

    ''' <summary>
    ''' Steps forward one position. Batch mode stops at the list count and package mode at
    ''' f_DII_Package_Qty. V2 mode stops at the maximum Get_Box_Level_*_Max returns for the active
    ''' Box_Level.
    ''' </summary>
    Private Sub tsbNext_Click(sender As System.Object, e As System.EventArgs) Handles tsbNext.Click
        If DII Is Nothing Then Exit Sub
        Select Case mbpc
            Case BarcodePrintCase.来料记录打印_DII
            Case BarcodePrintCase.来料记录打印_DII_批量
                If Index < ListOfDII.Count Then
                    Index += 1
                    DII = New t_DS_Item_Income(ListOfDII(Index - 1))
                    Generate_Barcode_DII(DII)
                End If
            Case BarcodePrintCase.来料包装标签打印
                If DII Is Nothing OrElse Index >= DII.f_DII_Package_Qty Then Exit Sub
                Index += 1
                Generate_Barcode_DII_Package(DII, Index)
            Case BarcodePrintCase.来料包装标签打印_V2
                If Box_Level = 1 AndAlso Index < DII.Get_Box_Level_One_Max Then
                    Index += 1
                    Generate_Label(Box_Level, Index)
                End If
                If Box_Level = 2 AndAlso Index < DII.Get_Box_Level_Two_Max Then
                    Index += 1
                    Generate_Label(Box_Level, Index)
                End If
                If Box_Level = 3 AndAlso Index < DII.Get_Box_Level_Three_Max Then
                    Index += 1
                    Generate_Label(Box_Level, Index)
                End If
                Set_Index_Text()
        End Select
    End Sub

    ''' <summary>
    ''' Jumps to position 1 when not already there, regenerating the label for the mode.
    ''' </summary>
    Private Sub tsbFirst_Click(sender As System.Object, e As System.EventArgs) Handles tsbFirst.Click
        If DII Is Nothing Then Exit Sub
        Select Case mbpc
            Case BarcodePrintCase.来料记录打印_DII
            Case BarcodePrintCase.来料记录打印_DII_批量
                If Index > 1 Then
                    Index = 1
                    DII = New t_DS_Item_Income(ListOfDII(Index - 1))
                    Generate_Barcode_DII(DII)
                End If
            Case BarcodePrintCase.来料包装标签打印
                If DII Is Nothing OrElse Index <= 1 Then Exit Sub
                Index = 1
                Generate_Barcode_DII_Package(DII, Index)
            Case BarcodePrintCase.来料包装标签打印_V2
                If DII IsNot Nothing AndAlso Index > 1 Then
                    Index = 1
                    Generate_Label(Box_Level, Index)
                End If
                Set_Index_Text()
        End Select
    End Sub

    ''' <summary>
    ''' Jumps to the last position: the list count, f_DII_Package_Qty, or the active level's
    ''' maximum.
    ''' </summary>
    Private Sub tsbLast_Click(sender As System.Object, e As System.EventArgs) Handles tsbLast.Click
        If DII Is Nothing Then Exit Sub
        Select Case mbpc
            Case BarcodePrintCase.来料记录打印_DII
            Case BarcodePrintCase.来料记录打印_DII_批量
                If Index < ListOfDII.Count Then
                    Index = ListOfDII.Count
                    DII = New t_DS_Item_Income(ListOfDII(Index - 1))
                    Generate_Barcode_DII(DII)
                End If
            Case BarcodePrintCase.来料包装标签打印
                If DII Is Nothing OrElse Index >= DII.f_DII_Package_Qty Then Exit Sub
                Index = DII.f_DII_Package_Qty
                Generate_Barcode_DII_Package(DII, Index)
            Case BarcodePrintCase.来料包装标签打印_V2
                If Box_Level = 1 AndAlso Index < DII.Get_Box_Level_One_Max Then
                    Index = DII.Get_Box_Level_One_Max
                    Generate_Label(Box_Level, Index)
                End If

                If Box_Level = 2 AndAlso Index < DII.Get_Box_Level_Two_Max Then
                    Index = DII.Get_Box_Level_Two_Max
                    Generate_Label(Box_Level, Index)
                End If
                If Box_Level = 3 AndAlso Index < DII.Get_Box_Level_Three_Max Then
                    Index = DII.Get_Box_Level_Three_Max
                    Generate_Label(Box_Level, Index)
                End If
                Set_Index_Text()
        End Select
    End Sub
    ''' <summary>
    ''' Hides header row 0 and fixed column 0 so only the label prints. It shows the preview dialog,
    ''' then restores both so the on-screen grid keeps its headers.
    ''' </summary>
    Private Sub tsbPreview_Click(sender As System.Object, e As System.EventArgs) Handles tsbPreview.Click
        If Not DII Is Nothing Then
            fgPrint.Rows(0).Visible = False
            fgPrint.Cols(0).Visible = False
            SetUp_Print(fgPrint)
            fgPrint.PrintGrid("打印标签", C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth Or C1.Win.C1FlexGrid.PrintGridFlags.ShowPreviewDialog)
            fgPrint.Rows(0).Visible = True
            fgPrint.Cols(0).Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Prepares the grid's PrintDocument. It selects the chosen printer by name, sets portrait and
    ''' high resolution, and clears header and footer. It then renders the grid to an image and sets
    ''' margins that centre that image on the paper. Paper sizes and margins are in hundredths of an
    ''' inch.
    ''' </summary>
    Private Sub SetUp_Print(fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim org_doc As System.Drawing.Printing.PrintDocument = fg.PrintParameters.PrintDocument
        If Not tsbLabelPrinter.SelectedItem Is Nothing Then
            Dim P1 As New System.Drawing.Printing.PrinterSettings()
            P1.PrinterName = tsbLabelPrinter.SelectedItem
            org_doc.PrinterSettings = P1

        End If
        org_doc.DefaultPageSettings.Landscape = False
        ' 横向还是纵向  
        org_doc.DefaultPageSettings.PrinterResolution.Kind = System.Drawing.Printing.PrinterResolutionKind.High
        ' 分辨率 Draft - 1, Low - 2, Medium - 3, High - 4, or Custom - 0
        fg.PrintParameters.Footer = ""
        ' The rendered image is only used for measuring and is disposed at the end.
        fg.PrintParameters.Header = ""
        Dim img As System.Drawing.Image = fg.CreateImage()
        Dim imgScale As Single = 1.0F


        ' When the image exceeds the paper in either dimension, the smaller ratio is used so both
        ' fit. For example, an 800x200 image on 400x300 paper gives min(0.5, 1.5) = 0.5.
        If (img.Width > org_doc.DefaultPageSettings.PaperSize.Width) Or (img.Height > org_doc.DefaultPageSettings.PaperSize.Height) Then
            'the image don't fit on the page, shrink it so it fits. 
            imgScale = CSng(System.Math.Min(org_doc.DefaultPageSettings.PaperSize.Width / img.Width, org_doc.DefaultPageSettings.PaperSize.Height / img.Height))
        End If
        'set the left/right margins 
        Dim hMargin As Long = CType(((org_doc.PrinterSettings.DefaultPageSettings.PaperSize.Width) - (img.Width * imgScale)) / 2, Long)

        ' Left margin is half the leftover width less MaginsDefault, floored at 0. For example,
        ' paper 400 and image 300 give a margin of 50, so the left margin is 49. Right and bottom
        ' margins stay 0.
        If hMargin > MaginsDefault Then
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = hMargin - MaginsDefault
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 0
        End If
        ' set the left/right margins 
        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Right = 0
        'set the top/bottom margins 
        Dim vMargin As Long = CType(((org_doc.PrinterSettings.DefaultPageSettings.PaperSize.Height) - (img.Height * imgScale)) / 2, Long)
        ' Top margin follows the same rule with the leftover height.
        If vMargin > MaginsDefault Then
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = vMargin - MaginsDefault
        Else
            fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 0
        End If
        fg.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Bottom = 0
        img.Dispose()

    End Sub

    ''' <summary>
    ''' Prints every label of the current mode by dispatching on PrintCase.
    ''' </summary>
    Private Sub tsbPrint_Click(sender As System.Object, e As System.EventArgs)
        Select Case PrintCase
            Case BarcodePrintCase.来料记录打印_DII
                Print_DII()
            Case BarcodePrintCase.来料记录打印_DII_批量
                Print_DII_Many()
            Case BarcodePrintCase.来料包装标签打印
                Print_DII_Package()
            Case BarcodePrintCase.来料包装标签打印_V2
                Print_DII_Package_V2()
        End Select
    End Sub

    ''' <summary>
    ''' Regenerates the record label from DII and prints it once without a dialog.
    ''' </summary>
    Public Sub Print_DII()
        Generate_Barcode_DII(DII)
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth)
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub
    ''' <summary>
    ''' Prints each listed record in turn. Index is set to the 1-based position and DII is reloaded
    ''' from the ID before each print.
    ''' </summary>
    Public Sub Print_DII_Many()
        For I = 0 To ListOfDII.Count - 1
            Dim diid As Long = ListOfDII(I)
            Index = I + 1
            DII = New ERP.t_DS_Item_Income(diid)
            Print_DII()
        Next
    End Sub
    ''' <summary>
    ''' FromPage and ToPage are 1-based and inclusive. They are shifted to 0-based list indexes for
    ''' ListOfDII.
    ''' </summary>
    Public Sub Print_DII_Many(FromPage As Integer, ToPage As Integer)
        For I As Integer = FromPage - 1 To ToPage - 1
            Dim diid As Long = ListOfDII(I)
            Index = I + 1
            DII = New ERP.t_DS_Item_Income(diid)
            Print_DII()
        Next
    End Sub
    ''' <summary>
    ''' Prints package labels FromPage..ToPage inclusive, setting Index first because the layout
    ''' reads it. DoEvents lets the UI process messages between print jobs.
    ''' </summary>
    Public Sub Print_DII_Package(FromPage As Integer, ToPage As Integer)
        For I = FromPage To ToPage
            Index = I
            Print_DII_Package(I)
            Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' Prints every package label from 1 to f_DII_Package_Qty. With a quantity of 0 nothing prints.
    ''' </summary>
    Public Sub Print_DII_Package()
        For I = 1 To DII.f_DII_Package_Qty
            Index = I
            Print_DII_Package(I)
            Application.DoEvents()
        Next
    End Sub
    Public Sub Print_DII_Package(I As Integer)
        Generate_Barcode_DII_Package(DII, I)
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth)
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Prints positions 1..f_DII_Package_Qty at the current Box_Level, whatever the maximum for
    ''' that level is.
    ''' </summary>
    Public Sub Print_DII_Package_V2()
        For I = 1 To DII.f_DII_Package_Qty
            Index = I
            Generate_Label(Box_Level, I)
            Print_DII_Package_V2_i()
        Next
    End Sub
    Public Sub Print_DII_Package_V2(FromPage As Integer, ToPage As Integer)
        For I = FromPage To ToPage
            Index = I
            Generate_Label(Box_Level, I)
            Print_DII_Package_V2_i()
        Next
    End Sub
    ''' <summary>
    ''' Prints whatever label is currently in the grid with header row and column hidden, then
    ''' restores them.
    ''' </summary>
    Public Sub Print_DII_Package_V2_i()
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth)

        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub

    Private Sub fgPrint_AfterResizeColumn(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgPrint.AfterResizeColumn
    End Sub

    Private Sub fgPrint_AfterResizeRow(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgPrint.AfterResizeRow
    End Sub

    Private Sub fgPrint_SizeChanged(sender As Object, e As System.EventArgs) Handles fgPrint.SizeChanged
    End Sub
    ''' <summary>
    ''' Shows the paper and grid sizes in centimetres when a printer is selected and its settings
    ''' are valid. Sizes in hundredths of an inch are multiplied by 2.54/100 and rounded to one
    ''' decimal. For example, a width of 400 gives 10.16, shown as 10.2 cm.
    ''' </summary>
    Private Sub Get_Size_Info()
        If Not tsbLabelPrinter.SelectedItem Is Nothing Then
            ' Is the printer connected or is it virtual?
            If fgPrint.PrintParameters.PrintDocument.PrinterSettings.IsValid Then
                Dim printerPageWidth As String = Math.Round((fgPrint.PrintParameters.PrintDocument.DefaultPageSettings.PaperSize.Width * Inch_cm / 100), 1)
                Dim printerPageHeight As String = Math.Round((fgPrint.PrintParameters.PrintDocument.DefaultPageSettings.PaperSize.Height * Inch_cm / 100), 1)
                Dim gridContentWidth As Decimal = Math.Round((GetGridContentWidth() * Inch_cm / 100), 1)
                Dim gridContentHeight As Decimal = Math.Round((GetGridContentHeight() * Inch_cm / 100), 1)
                rlSize.Text = "打印纸张: " & printerPageWidth & "cm，" & printerPageHeight & "cm  " & "表格尺寸：" & gridContentWidth & "cm, " & gridContentHeight & "cm"
                lblMargins.Text = "  边缘：" & (0.01 * MaginsDefault * 2.54) & "cm"

            End If
        End If
    End Sub
    ''' <summary>
    ''' Printed height is the bottom edge of the last row minus header row 0, which does not print.
    ''' </summary>
    Private Function GetGridContentHeight() As Integer
        Dim defaultRowHeight As Integer = fgPrint.Rows(0).Height

        ' if default row height is -1 it means we have never set a default row height 
        ' and grid's DefaultSize is assigned properly. 
        If defaultRowHeight = -1 Then
            ' A height of -1 means the row uses the grid's default size, so that value is
            ' subtracted instead.
            defaultRowHeight = fgPrint.Rows.DefaultSize
        End If


        ' Now that we have the defaultrowheight calculate the height of our grid yet to be printed.
        Return (fgPrint.Rows(fgPrint.Rows.Count - 1).Bottom - defaultRowHeight)
    End Function


    ''' <summary>
    ''' Printed width is the right edge of the last column minus fixed column 0, which is hidden
    ''' when printing.
    ''' </summary>
    Private Function GetGridContentWidth() As Integer
        ' calculate the width of our grid yet to be printed.
        Return (fgPrint.Cols(fgPrint.Cols.Count - 1).Right - fgPrint.Cols(0).Width)
    End Function

    ''' <summary>
    ''' Prints the page range typed in the From/To boxes. Non-numeric entries count as 1, and values
    ''' outside 1..the mode's count show an error and stop. If From exceeds To, the loops print
    ''' nothing.
    ''' </summary>
    Private Sub tsbPrintPage_Click(sender As System.Object, e As System.EventArgs) Handles tsbPrintPage.Click
        If DII Is Nothing Then Exit Sub
        Dim pFrom As Integer = 1, pTo As Integer = 1
        If Not IsNumeric(txtPrintFrom.Text) Then
            pFrom = 1
        Else
            pFrom = CType(txtPrintFrom.Text, Integer)
        End If
        If Not IsNumeric(txtPrintTo.Text) Then
            pTo = 1
        Else
            pTo = CType(txtPrintTo.Text, Integer)
        End If
        Select Case PrintCase
            Case BarcodePrintCase.来料记录打印_DII
                Print_DII()
            Case BarcodePrintCase.来料记录打印_DII_批量
                If pFrom < 1 Or pFrom > ListOfDII.Count Then MsgBox("页码序号有误。") : Exit Sub
                If pTo < 1 Or pTo > ListOfDII.Count Then MsgBox("页码序号有误。") : Exit Sub

                Print_DII_Many(pFrom, pTo)
            Case BarcodePrintCase.来料包装标签打印
                If pFrom < 1 Or pFrom > DII.f_DII_Package_Qty Then MsgBox("页码序号有误。") : Exit Sub
                If pTo < 1 Or pTo > DII.f_DII_Package_Qty Then MsgBox("页码序号有误。") : Exit Sub

                ' After printing a package range, the boxes advance to the next block of the same
                ' size, clamped to the package count. For example, 1-5 of 12 becomes 6-10, and
                ' 6-10 then becomes 11-12.
                Print_DII_Package(pFrom, pTo)
                If pTo < DII.f_DII_Package_Qty Then
                    Dim from As Integer = pTo + 1
                    Dim toP As Integer = pTo + (pTo - pFrom) + 1
                    If toP > DII.f_DII_Package_Qty Then toP = DII.f_DII_Package_Qty
                    txtPrintFrom.Text = from : txtPrintTo.Text = toP
                End If
            Case BarcodePrintCase.来料包装标签打印_V2
                If IBS Is Nothing Then Exit Sub
                ' V2 ranges are checked against the maximum for the active Box_Level, and each
                ' page sets Index before building its label.
                If pFrom < 1 Or pFrom > DII.Get_Box_Level_Max(Box_Level) Then MsgBox("页码序号有误。") : Exit Sub
                If pTo < 1 Or pTo > DII.Get_Box_Level_Max(Box_Level) Then MsgBox("页码序号有误。") : Exit Sub

                For I = pFrom To pTo
                    Index = I
                    Generate_Label(Box_Level, I)
                    Print_Label()
                Next
        End Select
    End Sub

    Private Sub tsbSave_Click(sender As System.Object, e As System.EventArgs)
        Try
            fgPrint.WriteXml("c:\x.xml")
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Fills the printer dropdown right after the designer components exist, so SetUp_Print can
        ' pick a printer by name.
        LoadPrinters()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Adds every installed printer name to the dropdown.
    ''' </summary>
    Private Sub LoadPrinters()
        Dim s As String
        Dim doc As New Drawing.Printing.PrintDocument()

        For Each s In Drawing.Printing.PrinterSettings.InstalledPrinters
            tsbLabelPrinter.Items.Add(s)
        Next
    End Sub
    Private Sub tsbLabelPrinter_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tsbLabelPrinter.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Without a box style (f_IBS_ID not positive) the old single-layout label is built. Otherwise
    ''' level one becomes active at position 1 and the counter is updated.
    ''' </summary>
    Public Sub GenerateLevelOneTag()
        If Not DII Is Nothing Then
            If DII.f_IBS_ID > 0 Then

                Box_Level = 1
                Index = 1
                Generate_Tag_TopLevel()
                Set_Index_Text()

            Else
                Generate_Barcode_DII_Package_V2_Old(DII)
            End If
        End If
    End Sub
    Private Sub tsbGenerateLevelOneTag_Click(sender As System.Object, e As System.EventArgs) Handles tsbGenerateLevelOneTag.Click
        GenerateLevelOneTag()
    End Sub
    ''' <summary>
    ''' Shows "Index/maximum" for the active level. For example, the third of eight level-two labels
    ''' shows "3/8".
    ''' </summary>
    Private Sub Set_Index_Text()
        If Box_Level = 1 Then lblIndex.Text = Index & "/" & DII.Get_Box_Level_One_Max
        If Box_Level = 2 Then lblIndex.Text = Index & "/" & DII.Get_Box_Level_Two_Max
        If Box_Level = 3 Then lblIndex.Text = Index & "/" & DII.Get_Box_Level_Three_Max
    End Sub
    ''' <summary>
    ''' Active box level 1-3, set by the level buttons. It drives navigation, counter text and V2
    ''' page printing.
    ''' </summary>
    Dim Box_Level As Integer = 1
    ''' <summary>
    ''' Activates level two at position 1 and builds its first label.
    ''' </summary>
    Private Sub tsbGenerateLevelTwoTag_Click(sender As System.Object, e As System.EventArgs) Handles tsbGenerateLevelTwoTag.Click
        If Not DII Is Nothing Then
            Box_Level = 2
            Index = 1
            Generate_Tag_SecondLevel(Index)
            Set_Index_Text()
        End If
    End Sub

    ''' <summary>
    ''' Activates level three at position 1 and builds its first label.
    ''' </summary>
    Private Sub tsbGenerate_Click(sender As System.Object, e As System.EventArgs) Handles tsbGenerateLevelThreeTag.Click
        If Not DII Is Nothing Then
            Box_Level = 3
            Index = 1
            Generage_Tag_LastLevel()
            Set_Index_Text()
        End If
    End Sub
    ''' <summary>
    ''' Dispatches to the builder for levels 1-3. Any other level leaves the grid unchanged.
    ''' </summary>
    Private Sub Generate_Label(Level As Integer, N As Integer)
        If DII Is Nothing Then Exit Sub
        If Level = 1 Then
            Generate_Tag_TopLevel(N)
        End If
        If Level = 2 Then
            Generate_Tag_SecondLevel(N)
        End If
        If Level = 3 Then
            Generate_Tag_LastLevel(N)
        End If
    End Sub

    ''' <summary>
    ''' Prints the whole package tree depth-first and restores Index afterwards. Styles 1 and 5
    ''' print only level-one labels. Styles 2 and 3 follow each level-one label with f_IBS_N1
    ''' level-two labels, and style 4 adds f_IBS_N2 level-three labels under each of those. For
    ''' example, 3 top labels with f_IBS_N1 = 4 print 3 + 12 labels, before any discrete-quantity
    ''' label.
    ''' </summary>
    Private Sub tsbPrintAll_Click(sender As System.Object, e As System.EventArgs) Handles tsbPrintAll.Click
        'Do loop on Tag Generator
        ' for Each Node 1 type ;  Sum etc,
        ' for Each Node 2 Type 


        If Not DII Is Nothing Then
            If DII.f_IBS_ID = 0 Then Exit Sub
            Dim Index_SAVE As Integer = Index
            If IBS.f_IBS_ID = 1 Or IBS.f_IBS_ID = 5 Then
                For I As Integer = 1 To DII.Get_Box_Level_One_Max
                    Index = I
                    Generate_Label(1, I)
                    Print_Label()
                Next
            End If
            If IBS.f_IBS_ID = 2 Or IBS.f_IBS_ID = 3 Then
                For I As Integer = 1 To DII.Get_Box_Level_One_Max
                    Index = I
                    Generate_Label(1, I)
                    Print_Label()
                    ' Inner positions restart at 1 and set Index, so the "散包" check inside
                    ' Generate_Tag_SecondLevel stays false within the loop.
                    For N As Integer = 1 To Convert.ToInt32(DII.f_IBS_N1)
                        Index = N
                        Generate_Label(2, N)
                        Print_Label()
                    Next
                Next
                ' One extra level-two label at position Get_Box_Level_Two_Max is printed for a
                ' discrete remainder. It becomes "散包" when that position exceeds f_IBS_N1.
                If DII.f_Discrete_Qty > 0 Then
                    Index = DII.Get_Box_Level_Two_Max
                    Generate_Label(2, DII.Get_Box_Level_Two_Max)
                    Print_Label()
                End If
            End If
            If IBS.f_IBS_ID = 4 Then
                For I As Integer = 1 To DII.Get_Box_Level_One_Max
                    Index = I
                    Generate_Label(1, I)
                    Print_Label()
                    For N As Integer = 1 To Convert.ToInt32(DII.f_IBS_N1)
                        Index = N
                        Generate_Label(2, N)
                        Print_Label()
                        For N2 As Integer = 1 To Convert.ToInt32(DII.f_IBS_N2)
                            Index = N2
                            Generate_Label(3, N2)
                            Print_Label()
                        Next
                    Next
                Next
                ' Same discrete-remainder label at level three. The "散包" switch applies when the
                ' position exceeds f_IBS_N2.
                If DII.f_Discrete_Qty > 0 Then
                    Index = DII.Get_Box_Level_Three_Max
                    Generate_Label(3, DII.Get_Box_Level_Three_Max)
                    Print_Label()
                End If
            End If
            Index = Index_SAVE

        End If
    End Sub
    ''' <summary>
    ''' Prints the current grid once, fit to page width, with header row and fixed column hidden
    ''' during printing.
    ''' </summary>
    Public Sub Print_Label()
        fgPrint.Rows(0).Visible = False
        fgPrint.Cols(0).Visible = False
        SetUp_Print(fgPrint)
        fgPrint.PrintGrid("打印标签", C1.Win.C1FlexGrid.PrintGridFlags.FitToPageWidth)
        fgPrint.Rows(0).Visible = True
        fgPrint.Cols(0).Visible = True
    End Sub
    ''' <summary>
    ''' Shows the package-label controls. SetupButtonForPrintDII hides them.
    ''' </summary>
    Public Sub SetupButtonForPrintPackageLabel()
        tsbGenerateLevelOneTag.Visible = True
        tsbGenerateLevelTwoTag.Visible = True
        tsbGenerateLevelThreeTag.Visible = True
        tsbFirst.Visible = True
        tsbPre.Visible = True
        tsbNext.Visible = True
        tsbLast.Visible = True
        lblIndex.Visible = True
        tsbPrintAll.Visible = True
    End Sub
    ''' <summary>
    ''' Loads the record and box style for the current DII_ID.
    ''' </summary>
    Private Sub tsbLoadData_Click(sender As System.Object, e As System.EventArgs) Handles tsbLoadData.Click
        Ini_DII_Package_Label_Data()

    End Sub


    ''' <summary>
    ''' Builds the record label on screen without printing.
    ''' </summary>
    Private Sub tsbGenerateDIITag_Click(sender As System.Object, e As System.EventArgs) Handles tsbGenerateDIITag.Click
        If Not DII Is Nothing Then
            Generate_Barcode_DII(DII)
        End If
    End Sub
    ''' <summary>
    ''' Centimetres per inch, used for the size readouts.
    ''' </summary>
    Const Inch_cm As Decimal = 2.54D
End Class
