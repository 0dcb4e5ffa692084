Namespace Utils
   ''' <summary>
   ''' These are check-digit helpers that work on strings of decimal digits, scanned from right to
   ''' left.
   ''' </summary>
   Public Class utilDV

#Region "getDigVerificador"

      ''' <summary>
      ''' Digits are weighted 2, 1, 2, … from the rightmost. Any product above 9 has its two digits
      ''' added. The check digit is 10 minus total Mod 10, with 10 becoming 0. For "79": 9×2=18
      ''' gives 1+8=9, then 7×1=7, so total=16 and the result is 10-6=4.
      ''' </summary>
      Public Shared Function getDigVerificadorMod10(ByVal codOrigem As String) As String
         Dim i As Integer, duplo As Integer, valdig As Integer, mult As Integer, total As Integer
         Dim dig1 As String, dig2 As String
         Try
            valdig = 0 : total = 0 : duplo = 2 : mult = 0
            ' A non-digit character makes Integer.Parse throw, and the exception is rethrown. An
            ' empty string skips the loop and gives "0".
            For i = codOrigem.Length To 1 Step -1
               mult = Integer.Parse(codOrigem.Substring(i - 1, 1)) * duplo
               If mult <= 9 Then
                  total += mult
               Else
                  ' A product is at most 9×2=18, so it always has exactly two digits here.
                  dig1 = mult.ToString.Substring(0, 1)
                  dig2 = mult.ToString.Substring(1, 1)
                  total += Integer.Parse(dig1) + Integer.Parse(dig2)
               End If
               duplo = If(duplo = 2, 1, 2)
            Next

            ' When total is a multiple of 10 this gives 10, which the next line maps to 0.
            valdig = (10 - (total Mod 10))
            If valdig > 9 Then valdig = 0
            Return valdig.ToString
         Catch ex As Exception
            Throw ex
         End Try
      End Function

      ''' <summary>
      ''' The strings are compared exactly, so DV must be a single digit with no spaces.
      ''' </summary>
      Public Shared Function ValidaDigVerificadorMod10(ByVal CodOrigem As String, _
                                                   ByVal DV As String) As Boolean
         Dim digver As String
         digver = getDigVerificadorMod10(CodOrigem)
         If digver = DV Then
            Return (True)
         Else
            Return (False)
         End If
      End Function

#End Region

#Region "Digito Verificador Modulo 11"

      ''' <summary>
      ''' Digits are weighted 2 to 9 from the rightmost, and the weights restart at 2 after 9. For
      ''' "261533": 3×2+3×3+5×4+1×5+6×6+2×7=90, and 90 Mod 11=2, so the result is 11-2=9.
      ''' </summary>
      Public Shared Function getDigVerificadorMod11(ByVal codOrigem As String) As String
         Dim i As Integer, valDig As Integer, multiplicador As Integer, digVerificador As Integer, digSoma As Integer
         Try
            valDig = 0 : i = 0 : digVerificador = 0 : multiplicador = 2 : digSoma = 0
            For i = codOrigem.Length To 1 Step -1
               valDig = Integer.Parse(codOrigem.Substring(i - 1, 1)) * multiplicador
               digSoma = digSoma + valDig
               If multiplicador < 9 Then
                  multiplicador = multiplicador + 1
               Else
                  multiplicador = 2
               End If
            Next
            ' Remainders 0 and 1 give 11 and 10, and the next line turns both into 0.
            digVerificador = (11 - (digSoma Mod 11))
            If digVerificador > 9 Then digVerificador = 0
            Return digVerificador.ToString
         Catch ex As Exception
            Throw ex
         End Try
      End Function

      ''' <summary>
      ''' The second digit is computed over the code with the first digit appended, so the result is
      ''' always two characters.
      ''' </summary>
      Public Shared Function getDigVerificadorDuploMod11(ByVal codOrigem As String) As String
         Dim dig1 As String, dig2 As String
         Dim doisdigitos As String
         dig1 = getDigVerificadorMod11(codOrigem)
         doisdigitos = codOrigem + dig1
         dig2 = getDigVerificadorMod11(doisdigitos)
         Return (dig1 + dig2)
      End Function

      Public Shared Function ValidaDigVerificadorMod11(ByVal CodOrigem As String, _
                                                       ByVal DV As String) As Boolean
         Dim digver As String
         digver = getDigVerificadorMod11(CodOrigem)
         If digver = DV Then
            Return (True)
         Else
            Return (False)
         End If
      End Function

      ''' <summary>
      ''' This repeats getDigVerificadorDuploMod11 and compares its two-character result exactly
      ''' with DvDuplo.
      ''' </summary>
      Public Shared Function ValidaDigVerificadorDuploMod11(ByVal codOrigem As String, _
                                                            ByVal DvDuplo As String) As Boolean
         Dim dig1 As String, dig2 As String, digCompleto As String
         Dim umdigito As String
         dig1 = getDigVerificadorMod11(codOrigem)
         umdigito = codOrigem + dig1
         dig2 = getDigVerificadorMod11(umdigito)
         digCompleto = dig1 + dig2
         If digCompleto = DvDuplo Then
            Return (True)
         Else
            Return (False)
         End If
      End Function

#End Region

      ''' <summary>
      ''' This accepts only ASCII '0' to '9', and returns True for an empty string.
      ''' </summary>
      Private Shared Function SoNumeros(ByVal str As String) As Boolean
         Dim c As Char
         Try
            For Each c In str
               If c < "0"c OrElse c > "9"c Then
                  Return (False)
               End If
            Next
            Return (True)
         Catch ex As Exception
            Throw ex
         End Try
      End Function

   End Class
End Namespace
