''' <summary>
''' The name the product picker uses for ProgramPhrase (the same Program.Program_Phrase codes);
''' its members take their numbers from ProgramPhrase so the two cannot drift apart.
''' </summary>
Public Enum Program_Phrase
    废止del = ProgramPhrase.废止del
End Enum
