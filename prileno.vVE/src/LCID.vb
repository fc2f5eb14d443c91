''' <summary>
''' Windows locale identifiers of the cultures the module tells apart (CultureInfo.LCID)
''' </summary>
Public Enum LCID As Integer
  de_de = 1031
  de_ch = 2055
  de_at = 3079
  de_lu = 4103
  de_li = 5127
End Enum
