Imports ERP

Public Class frmPrintDII
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' DII must not be Nothing; both properties are set before the barcode.
    ''' </summary>
    Sub New(ByVal DII As t_DS_Item_Income)

        ' 此调用是设计器所必需的。
        Me.New()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        ucPrint.DII_ID = DII.IDValue
        ucPrint.DII = DII

        ucPrint.Generate_Barcode_DII(DII)

    End Sub
End Class
