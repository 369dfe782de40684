''' <summary>
''' Bu_ID of the business units the programs treat in their own way (compared with Bu.ID and
''' passed to Company.GetBu).
''' </summary>
Public Enum en_Bu
    苏州新业务1部 = 1
    苏州汽雨杰 = 2
    RALDATECPoudre_业务 = 3
    上海贸易 = 4
    HGI = 5
    Z54 = 6
    Norbenix_Zenlevo = 7
    TRACK = 8
    VDM = 9
    上海雨刮 = 10
    亨豪冲制 = 11
    冲制车间_分公司 = 12
    冲制车间_有限公司 = 13
    分公司_其它 = 14
    压铸车间 = 15
    外贸件 = 16
    天窗 = 17
    安徽胜华波雨刮 = 18
    工模车间 = 19
    座椅电机 = 20
    弯管 = 21
    摇窗电机 = 22
    注塑车间 = 23
    胶条车间 = 24
    车窗电机 = 25
    金工车间 = 26
End Enum
