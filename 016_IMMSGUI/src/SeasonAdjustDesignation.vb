''' <summary>
''' Designates which season-adjust source applies, with None_e for none.
''' </summary>
Public Enum SeasonAdjustDesignation
    None_e
    ACCSeasonAdjust_e
    LegacySeasonAdjust_e
    SystemSeasonAdjust_e
End Enum
