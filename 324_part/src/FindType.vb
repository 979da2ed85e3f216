''' <summary>
''' The search span that Find1 hands to GARRAVEX_File.F_SuperSearch (its Year argument): a keyword
''' search looks back over 100 years, as the other keyword searches do.
''' </summary>
Public Enum FindType
    KeyWord = 100
End Enum
