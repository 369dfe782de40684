''' <summary>
''' A product row of a monthly need plan as t_SO_Need_Plan_Month.Insert_Product adds it: the SO_Need_Plan row
''' (t_SO_Need_Plan) of the product just inserted.
''' </summary>
Public Class t_SO_Need_Plan_Product
    Inherits t_SO_Need_Plan

    Public Sub New()
        MyBase.New()
    End Sub
End Class
