Public Enum NWWViolationType
  None
  ZeroAllRuntimes
  AdjustProgram
End Enum

''' <summary>
''' It is Byte-backed with explicit values, so renaming members keeps their numbers.
''' </summary>
Public Enum ProgramStackOverlapSetting As Byte
  Stack_e = 0
  Overlap_e = 1
  ' The other parts' spellings of the same values.
  Stack = Stack_e
  Off = Stack_e
  Advance_sos_setting = Stack_e
  Overlap = Overlap_e
End Enum
