Namespace Utils
''' <summary>
''' Date strings are normalized to yyyyMMdd digits, and the date parts are read back from that form.
''' </summary>
Public Class utilData

#Region "Formatação - Data Invertida"

   ''' <summary>
   ''' Separators are removed first, so only digit positions matter. For eDDMMYYYY, digits 0-1 are
   ''' the day, 2-3 the month and the rest the year, reassembled as year, month, day.
   ''' </summary>
   Public Shared Function getDataInvertidaFromString(ByVal data As String, ByVal padrao As eFormatoDataString) As String
      Dim dia As String
      Dim dataSomenteNumeros As String = utilGeral.getSomenteNumerosFromString(data)
      dia = ""
      Dim retorno As String
      Dim mes As String = ""
      Dim ano As String = ""
      Try
         Select Case padrao
            Case eFormatoDataString.eDDMMYYYY
               dia = dataSomenteNumeros.Substring(0, 2)
               mes = dataSomenteNumeros.Substring(2, 2)
               ' Substring(4) takes every remaining digit, so a two-digit year stays two digits in
               ' the result.
               ano = dataSomenteNumeros.Substring(4)
               retorno = ano + mes + dia
            Case eFormatoDataString.eMMDDYYYY
               dia = dataSomenteNumeros.Substring(2, 2)
               mes = dataSomenteNumeros.Substring(0, 2)
               ano = dataSomenteNumeros.Substring(4)
               retorno = ano + mes + dia
            Case eFormatoDataString.eYYYYMMDD
               ' YYYYMMDD input is returned as its digits, with no checking.
               retorno = dataSomenteNumeros
            Case Else
               retorno = ""
         End Select
      Catch ex As Exception
         ' If there are too few digits for the Substring calls, the original text comes back
         ' unchanged instead.
         retorno = data
      End Try
      Return retorno
   End Function

#End Region

#Region "Partes da data"

   ''' <summary>
   ''' Reads "dd/MM/yyyy HH:mm" or "dd/MM/yyyy HH:mm:ss"; other text gives Nothing (Date.MinValue).
   ''' </summary>
   Public Shared Function getDateTimeFromString(ByVal dataHora As String) As DateTime
      Dim retorno As DateTime
      ' The True/False result is ignored. InvariantCulture makes '/' match a literal slash.
      DateTime.TryParseExact(dataHora, New String() {"dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy HH:mm"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, retorno)
      Return retorno
   End Function

   Public Shared Function getAnoFromData(ByVal data As String, ByVal padrao As eFormatoDataString) As Integer
      ' Val reads leading digits and returns 0 for empty or non-numeric text, so bad input gives 0
      ' instead of throwing.
      Return CInt(Val(Left(getDataInvertidaFromString(data, padrao), 4)))
   End Function

   Public Shared Function getMesFromData(ByVal data As String, ByVal padrao As eFormatoDataString) As Integer
      ' Mid is 1-based: positions 5-6 of yyyyMMdd hold the month.
      Return CInt(Val(Mid(getDataInvertidaFromString(data, padrao), 5, 2)))
   End Function

   Public Shared Function getDiaFromData(ByVal data As String, ByVal padrao As eFormatoDataString) As Integer
      ' Positions 7-8 of yyyyMMdd hold the day.
      Return CInt(Val(Mid(getDataInvertidaFromString(data, padrao), 7, 2)))
   End Function

#End Region

End Class
End Namespace
