''' <summary>
''' Which side a View_DP shows: by department or by product (View_DP.P_ID and ShowAllProduct go
''' with the product view).
''' </summary>
Public Enum DPView
    Department = 1
    Product = 2
End Enum
