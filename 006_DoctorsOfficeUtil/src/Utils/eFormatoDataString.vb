Namespace Utils
Public Enum eFormatoDataString
   eYYYYMMDD = 0
   eDDMMYYYY = 1
   eMMDDYYYY = 2
   ''' <summary>
   ''' DiaMesAno and DDMMYYY reuse eDDMMYYYY's value 1, so Select Case treats all three alike.
   ''' </summary>
   DiaMesAno = eDDMMYYYY
   DDMMYYY = eDDMMYYYY
End Enum
End Namespace
