''' <summary>
''' Item_Type.Item_Type_ID of the types the code tests by name: items of type 1 are production
''' materials (the issuing forms check them against the BOM), type 2 packaging materials.
''' </summary>
Public Enum Item_Type
    生产物料 = 1
    包装材料 = 2
End Enum
