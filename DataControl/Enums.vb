''' <summary>
''' Mode of a form or of an operation. Several names stand for inserting a record (Insert, Add,
''' Add_New, ADDNEW, New_Mode, OP_ADD, Create); each form compares only against the names it uses
''' itself, so every name has a value of its own, but for Add_New: frmSO opens the disassembly form
''' (which reads Add_New as a new sheet) with Insert, so the two are one value.
''' </summary>
Public Enum OP_Mode
    None = 0
    Insert = 1
    Update = 2
    Delete = 3
    Show = 4
    Add = 5
    Edit = 6
    Add_New = 1
    ADDNEW = 8
    Create = 9
    Modify = 10
    OP_ADD = 11
    New_Mode = 12
    类型_更新模式 = 13
End Enum

''' <summary>The monthly report an object edits (frmMR_Editor).</summary>
Public Enum en_Ob
    仓库库存月报_零件_仅数量 = 1
    仓库库存月报_成品_仅数量 = 2
    仓库财务月报 = 3
    供应商月报_限定供应商 = 4
    供应商月报_主体_限定供应商 = 5
End Enum
