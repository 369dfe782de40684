''' <summary>
''' Phase of a program, the Phrase_ID of table Phrase, stored in Program.Program_Phrase and
''' Product.Phrase_ID. A new program starts in 意向阶段; a program in 废止del is abandoned and its
''' products are left out of the stock pickers.
''' </summary>
Public Enum ProgramPhrase
    意向阶段 = 1
    废止del = 9
End Enum
