''' <summary>
''' Date ranges of the query screens. The first eleven follow the date combo boxes ("不限", "今日",
''' "本周", ...; see Bu.Get_Date_Option); the rest are ranges the code asks for by name. Bu.Query_Date_Start,
''' Bu.Query_Date_End and Bu.MakeUp_Query_Date turn each into dates.
''' </summary>
Public Enum DateOption
    不限 = 0
    当日 = 1
    本周 = 2
    本月 = 3
    上月 = 4
    上上月 = 5
    本年 = 6
    去年 = 7
    前年 = 8
    前年以前 = 9
    今年和去年 = 10
    ''' <summary>From the given start date to the given end date (that day included).</summary>
    自定义 = 11
    近一周 = 12
    近一月 = 13
    最近三个月 = 14
    最近三月 = 15
    ''' <summary>The default period of a screen: the last three months.</summary>
    缺省 = 16
    按缺省期限 = 17
    ''' <summary>No date limit, as 不限.</summary>
    所有 = 18
    enAll = 19
    None = 20
    ''' <summary>Today, as 当日.</summary>
    Daily = 21
    ThisWeek = 22
    This_Month = 23
    ''' <summary>The date a sale was authorised on; no range of its own (no date limit here).</summary>
    认证日期 = 24
End Enum
