Imports DataControl

''' <summary>
''' The assembly-line design a product is built on (Product.Assembly_Line_Design_ID), a row of
''' Assembly_Line_Design.
''' </summary>
<Serializable()> Public Class AssemblyLineDesign
    Private mID As Long
    Private mName As String = ""

    ''' <summary>
    ''' Loads the design ID. 0 (a product without a design) or an unknown ID leaves it unnamed.
    ''' </summary>
    Public Sub New(ByVal ID As Long)
        mID = ID
        If ID <= 0 Then Exit Sub
        Dim dr As DataRow = ERP_Sql.PRow("Select Assembly_Line_Design_Name From Assembly_Line_Design Where Assembly_Line_Design_ID=@p0", ID)
        If dr IsNot Nothing Then mName = DC.NotNull(dr.Item("Assembly_Line_Design_Name"))
    End Sub

    ReadOnly Property ID As Long
        Get
            Return mID
        End Get
    End Property
    ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property
End Class
