''' <summary>
''' One line of a product's parts list (a row of its PS table): Quantity of Child go into one Parent.
''' ID is the row's ID in the PS table and ParentRowID the ID of the parent's own line (0 at the
''' top), so the lines form a tree under the product's material.
''' </summary>
<Serializable()> Public Class BOM_Relation
    Private mProduct As Product
    Private mID As Long
    Private mParentRowID As Long
    Private mParent As Material
    Private mChild As Material
    Private mQuantity As Double
    Private mRemark As String
    Private mOrderID As Integer
    Private mUnit As String = ""
    Private mUnit2 As String = ""
    Private mUnitExchange As Double = 1
    Private mQty2 As Double

    Public Sub New(ByVal P As Product, ByVal ID As Long, ByVal ParentRowID As Long, ByVal Parent As Material, ByVal Child As Material,
                   ByVal Quantity As Double, ByVal Remark As String, ByVal OrderID As Integer, ByVal Qty2 As Double)
        mProduct = P
        mID = ID
        mParentRowID = ParentRowID
        mParent = Parent
        mChild = Child
        mQuantity = Quantity
        mRemark = Remark
        mOrderID = OrderID
        mQty2 = Qty2
    End Sub

    ''' <summary>
    ''' The same with the line's own units: Qty2 is the quantity in Unit2, UnitExchange Unit2 per
    ''' Unit. Null units from the table are taken as "" and a null exchange as 1.
    ''' </summary>
    Public Sub New(ByVal P As Product, ByVal ID As Long, ByVal ParentRowID As Long, ByVal Parent As Material, ByVal Child As Material,
                   ByVal Quantity As Double, ByVal Remark As String, ByVal OrderID As Integer,
                   ByVal Unit As Object, ByVal Unit2 As Object, ByVal UnitExchange As Object, ByVal Qty2 As Object)
        Me.New(P, ID, ParentRowID, Parent, Child, Quantity, Remark, OrderID, CDbl(DataControl.DC.Isnull(Qty2, 0)))
        mUnit = DataControl.DC.NotNull(Unit)
        mUnit2 = DataControl.DC.NotNull(Unit2)
        mUnitExchange = CDbl(DataControl.DC.Isnull(UnitExchange, 1))
    End Sub

    ''' <summary>The line's ID in the PS table.</summary>
    ReadOnly Property ID As Long
        Get
            Return mID
        End Get
    End Property
    ReadOnly Property Child As Material
        Get
            Return mChild
        End Get
    End Property
End Class
