Namespace Utils
Public Enum eFormatoDataString
   eYYYYMMDD = 0
   eDDMMYYYY = 1
   eMMDDYYYY = 2
End Enum
End Namespace
