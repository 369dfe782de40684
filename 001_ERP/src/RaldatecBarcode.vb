''' <summary>
''' Text of the labels the system prints and reads back from a scanner. Each label is a kind tag
''' and numbers joined by "-": DII-id (a delivery), DIIP-id-n (package n of a delivery, n = 0 for
''' a package label without a number), DIIQ-id-qty (a package of a given quantity), SMLI-id,
''' SMM-id and SMT-id (lot package, middle and top box of a supplier delivery), IST-id and
''' ISTS-id (storage area and unit), PWC-id (work centre), MPIWC-id (production plan line) and VC-area-unit-version-lot-qty (a lot
''' in a storage place, the stock label of frmPrintLotLabel). A decoder gives Nothing (or 0) for
''' text of another kind, so a scan can be tried against each in turn.
''' ShbBarcode, its older name, gives the same decoders.
''' </summary>
Public Module RaldatecBarcode
    Private Const Sep As Char = "-"c

    ''' <summary>The numbers of a label of kind Tag, or Nothing when Text is not such a label.</summary>
    Private Function Parts(Text As String, Tag As String, Count As Integer) As Decimal()
        If Text Is Nothing Then Return Nothing
        Dim P() As String = Text.Trim.Split(Sep)
        If P.Length <> Count + 1 OrElse Not String.Equals(P(0), Tag, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim R(Count - 1) As Decimal
        For i As Integer = 1 To Count
            If Not Decimal.TryParse(P(i), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, R(i - 1)) Then Return Nothing
        Next
        Return R
    End Function
    Private Function Id(Text As String, Tag As String) As Long
        Dim P = Parts(Text, Tag, 1)
        If P Is Nothing OrElse P(0) <= 0 Then Return 0
        Return CLng(P(0))
    End Function
    Private Function Num(D As Decimal) As String
        Return D.ToString("0.##########", Globalization.CultureInfo.InvariantCulture)
    End Function

#Region "Deliveries"
    ''' <summary>Label of a delivery.</summary>
    Public Function Code_DII(DII As t_DS_Item_Income) As String
        Return "DII" & Sep & DII.IDValue
    End Function
    ''' <summary>Label of package Index of a delivery.</summary>
    Public Function Code_DII_Package_V1(DII As t_DS_Item_Income, Index As Integer) As String
        Return "DIIP" & Sep & DII.IDValue & Sep & Index
    End Function
    ''' <summary>Package label of a delivery without a package number.</summary>
    Public Function Code_DII_Package_V2(DII As t_DS_Item_Income) As String
        Return "DIIP" & Sep & DII.IDValue & Sep & 0
    End Function
    ''' <summary>Label of a package of a delivery holding Qty.</summary>
    Public Function Code_DII_Package_V8(DII As t_DS_Item_Income, Qty As Decimal) As String
        Return "DIIQ" & Sep & DII.IDValue & Sep & Num(Qty)
    End Function
    ''' <summary>The delivery named by a delivery or package label; 0 for other text.</summary>
    Public Function Decode_DII(Text As String) As Long
        Dim R As Long = Id(Text, "DII")
        If R > 0 Then Return R
        For Each Tag In New String() {"DIIP", "DIIQ"}
            Dim P = Parts(Text, Tag, 2)
            If P IsNot Nothing AndAlso P(0) > 0 Then Return CLng(P(0))
        Next
        Return 0
    End Function
#End Region

#Region "Supplier boxes"
    ''' <summary>Label of a lot package (stored in its Code when it is registered).</summary>
    Public Function Code_Supplier_Manu_Lot_Package(SMLI As t_Supplier_Manu_Lot_Item) As String
        Return "SMLI" & Sep & SMLI.IDValue
    End Function
    ''' <summary>
    ''' The lot package a label names, with only its ID set (the caller loads it with
    ''' IDExistAndFill, which tells an unregistered label); Nothing for other text.
    ''' </summary>
    Public Function DeCode_Supplier_Manu_Lot_Package(Text As String) As t_Supplier_Manu_Lot_Item
        Dim R As Long = Id(Text, "SMLI")
        If R <= 0 Then Return Nothing
        Dim T As New t_Supplier_Manu_Lot_Item
        T.f_SMLI_ID = R
        Return T
    End Function
    ''' <summary>The middle box a label names, with only its ID set; Nothing for other text.</summary>
    Public Function DeCode_Supplier_Manu_Middle_Box(Text As String) As t_Supplier_Manu_Middle_Box
        Dim R As Long = Id(Text, "SMM")
        If R <= 0 Then Return Nothing
        Dim T As New t_Supplier_Manu_Middle_Box
        T.f_SMM_ID = R
        Return T
    End Function
    ''' <summary>The top box a label names, with only its ID set; Nothing for other text.</summary>
    Public Function DeCode_Supplier_Manu_Top_Box(Text As String) As t_Supplier_Manu_Top_Box
        Dim R As Long = Id(Text, "SMT")
        If R <= 0 Then Return Nothing
        Dim T As New t_Supplier_Manu_Top_Box
        T.f_SMT_ID = R
        Return T
    End Function
#End Region

#Region "Places"
    ''' <summary>Label of a lot in a storage place with a quantity (the stock label).</summary>
    Public Function Code_Old_Inv_VC(Ist_ID As Integer, Sub_Ist_ID As Integer, IV_ID As Integer, LotID As Long, Qty As Decimal) As String
        Return String.Join(Sep, New String() {"VC", Ist_ID.ToString, Sub_Ist_ID.ToString, IV_ID.ToString, LotID.ToString, Num(Qty)})
    End Function
    ''' <summary>The stock line a stock label carries (place, version, lot, quantity); Nothing for other text.</summary>
    Public Function Decode_Old_Inv_VC(Text As String) As t_Account_Storage_Part2_Inv
        Dim P = Parts(Text, "VC", 5)
        If P Is Nothing OrElse P(2) <= 0 Then Return Nothing
        Dim V As New t_Account_Storage_Part2_Inv
        V.f_IST_ID = CInt(P(0))
        V.f_Sub_IST_ID = CInt(P(1))
        V.f_IV_ID = CInt(P(2))
        V.f_LotID = CLng(P(3))
        V.f_Qty = P(4)
        Return V
    End Function
    ''' <summary>The storage area a label names (loaded); Nothing for other text or an unknown area.</summary>
    Public Function Decode_Item_Storage(Text As String) As t_Item_Storage
        Dim R As Long = Id(Text, "IST")
        If R <= 0 Then Return Nothing
        Dim S As New t_Item_Storage(R)
        If S.IDValue <= 0 Then Return Nothing
        Return S
    End Function
    ''' <summary>The storage unit a label names (loaded); Nothing for other text or an unknown unit.</summary>
    Public Function Decode_Item_Storage_Sub(Text As String) As t_Item_Storage_Sub
        Dim R As Long = Id(Text, "ISTS")
        If R <= 0 Then Return Nothing
        Dim S As New t_Item_Storage_Sub(R)
        If S.IDValue <= 0 Then Return Nothing
        Return S
    End Function
    ''' <summary>The work centre a label names (loaded); Nothing for other text or an unknown centre.</summary>
    Public Function Decode_PWC(Text As String) As t_P_WC
        Dim R As Long = Id(Text, "PWC")
        If R <= 0 Then Return Nothing
        Dim W As New t_P_WC(R)
        If W.IDValue <= 0 Then Return Nothing
        Return W
    End Function
    ''' <summary>The production plan line a label names (loaded); Nothing for other text or an unknown line.</summary>
    Public Function DeCode_MpiWc(Text As String) As t_MPI_WC
        Dim R As Long = Id(Text, "MPIWC")
        If R <= 0 Then Return Nothing
        Dim M As New t_MPI_WC(R)
        If M.IDValue <= 0 Then Return Nothing
        Return M
    End Function
#End Region
End Module
