Namespace Utils
Public Class utilData

#Region "Formatação - Data Invertida"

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
               ano = dataSomenteNumeros.Substring(4)
               retorno = ano + mes + dia
            Case eFormatoDataString.eMMDDYYYY
               dia = dataSomenteNumeros.Substring(2, 2)
               mes = dataSomenteNumeros.Substring(0, 2)
               ano = dataSomenteNumeros.Substring(4)
               retorno = ano + mes + dia
            Case eFormatoDataString.eYYYYMMDD
               retorno = dataSomenteNumeros
            Case Else
               retorno = ""
         End Select
      Catch ex As Exception
         retorno = data
      End Try
      Return retorno
   End Function

#End Region

End Class
End Namespace
