Imports System.Data
Imports System.Text.RegularExpressions

Namespace Utils
Public Class utilGeral

#Region "getUFCodBySigla"

   ''' <summary>
   ''' Only the first two characters count, in any case, so "sp" and "SPX" both give 35. Nothing, a
   ''' string shorter than 2 characters, or an unlisted abbreviation gives 0.
   ''' </summary>
   Public Shared Function getUFCodBySigla(ByVal uf As String) As Integer
      If Not uf Is Nothing AndAlso uf.Length >= 2 Then
         Dim siglaUpper As String = uf.Substring(0, 2).ToUpper
         Select Case siglaUpper
            Case "RO" : Return (11)
            Case "AC" : Return (12)
            Case "AM" : Return (13)
            Case "RR" : Return (14)
            Case "PA" : Return (15)
            Case "AP" : Return (16)
            Case "TO" : Return (17)
            Case "MA" : Return (21)
            Case "PI" : Return (22)
            Case "CE" : Return (23)
            Case "RN" : Return (24)
            Case "PB" : Return (25)
            Case "PE" : Return (26)
            Case "AL" : Return (27)
            Case "SE" : Return (28)
            Case "BA" : Return (29)
            Case "MG" : Return (31)
            Case "ES" : Return (32)
            Case "RJ" : Return (33)
            Case "SP" : Return (35)
            Case "PR" : Return (41)
            Case "SC" : Return (42)
            Case "RS" : Return (43)
            Case "MS" : Return (50)
            Case "MT" : Return (51)
            Case "GO" : Return (52)
            Case "DF" : Return (53)
            Case Else
               Return (0)
         End Select
      Else
         Return (0)
      End If
   End Function

#End Region

#Region "getDigVerificador"

   ''' <summary>
   ''' Every character that is not a digit is removed: "123.456-78" gives "12345678". In .NET, \d
   ''' also matches non-ASCII decimal digits. A Nothing text makes Replace throw
   ''' ArgumentNullException, which is an ArgumentException and is caught here, so the function
   ''' returns Nothing.
   ''' </summary>
   Public Shared Function getSomenteNumerosFromString(ByVal text As String) As String
      Const tipoRegx As String = "[^\d]"
      Dim textoFinal As String = Nothing
      Try
         ' A new Regex is built on every call.
         Dim re As New Regex(tipoRegx)
         textoFinal = re.Replace(text, "")
      Catch ex As ArgumentException
      End Try
      Return (textoFinal)
   End Function

#End Region

#Region "getDataNormalParse"

   ' Reads a date stored as yyyyMMdd (as UString.DataInvertida gives it) into Data.
   Public Shared Function getDataNormalParse(ByVal dataNormal As String, ByRef Data As Date) As Boolean
      ' Exactly eight digits in year-month-day order are required. On failure it returns False and
      ' Data holds the default Date.
      Return Date.TryParseExact(dataNormal, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Data)
   End Function

#End Region

#Region "Formatação - Numero de Série da Nota Fiscal"

   ''' <summary>
   ''' The text is uppercased, and "/", "-" and every "DO" are removed. If 11 characters remain they
   ''' are laid out as DO + 6 + "-" + 4 + "/" + 1: "do123456-7890/1" becomes "12345678901" and then
   ''' "DO123456-7890/1". Otherwise the cleaned text is returned, not the original.
   ''' </summary>
   Public Shared Function FormataNumeroDeSerie(ByVal ns As String) As String
      Dim retorno As String
      ns = ns.ToUpper
      ns = ns.Replace("/", "").Replace("-", "").Replace("DO", "")
      If ns.Length = 11 Then
         retorno = "DO" + ns.Substring(0, 6) + "-" + ns.Substring(6, 4) + _
         "/" + ns.Substring(10, 1)
         Return (retorno)
      Else
         Return (ns)
      End If
   End Function

   ''' <summary>
   ''' The check needs at least 11 characters overall, exactly 11 digits, and a last digit of 1.
   ''' "DO123456-7890/1" yields "12345678901" and passes. A Nothing ns throws.
   ''' </summary>
   Public Shared Function ValidaNumeroDeSerie(ByVal ns As String) As Boolean
      Dim numSerieSomenteNumeros As String
      If ns.Length >= 11 Then
         numSerieSomenteNumeros = getSomenteNumerosFromString(ns)
         If numSerieSomenteNumeros.Length = 11 AndAlso numSerieSomenteNumeros.EndsWith("1") Then
            Return (True)
         Else
            Return (False)
         End If
      Else
         Return (False)
      End If
   End Function

#End Region

#Region "Formatação - Data Normal"

   ''' <summary>
   ''' Eight digits in yyyyMMdd order are rearranged as dd/MM/yyyy without any date check:
   ''' "12345678" gives "78/56/1234". Any other digit count returns the input unchanged.
   ''' </summary>
   Public Shared Function getDataNormalAsString(ByVal data As String) As String
      Dim retorno As String
      Dim dataSomenteNumeros As String = getSomenteNumerosFromString(data)
      If dataSomenteNumeros.Length = 8 Then
         retorno = dataSomenteNumeros.Substring(6, 2) + "/" + dataSomenteNumeros.Substring(4, 2) + "/" + dataSomenteNumeros.Substring(0, 4)
         Return (retorno)
      Else
         Return (data)
      End If
   End Function

#End Region

   ''' <summary>
   ''' Exactly 11 digits are laid out as 3.3.3-2: "12345678901" gives "123.456.789-01". Shorter
   ''' input, or input whose digit count is not 11, is returned as given. A Nothing s throws.
   ''' </summary>
   Public Shared Function FormataCPF(ByVal s As String) As String
      Dim st As String = ""
      If s.Length >= 11 Then
         st = getSomenteNumerosFromString(s)
         If st.Length = 11 Then
            Try
               st = st.Substring(0, 3) & "." & st.Substring(3, 3) & "." & _
                    st.Substring(6, 3) & "-" & st.Substring(9)
            Catch ex As Exception
               st = s
            End Try
         Else
            st = s
         End If
      Else
         st = s
      End If
      Return st
   End Function

#Region "getDataSet - Retorno"

   ''' <summary>
   ''' The one-row status table is wrapped in a DataSet. Any failure returns an empty DataSet with
   ''' no tables.
   ''' </summary>
   Public Shared Function CriaDataSetRetorno(ByVal mensagem As String) As DataSet
      Dim ds As New DataSet
      Dim dt As DataTable
      Try
         dt = CriaDataTableRetorno(mensagem)
         ds.Tables.Add(dt)
         Return (ds)
      Catch ex As Exception
         Return (New DataSet)
      End Try
   End Function

   ''' <summary>
   ''' The result has one String column named STATUS and one row holding mensagem. Any failure
   ''' returns a DataTable with no columns.
   ''' </summary>
   Public Shared Function CriaDataTableRetorno(ByVal mensagem As String) As DataTable
      Dim dt As New DataTable
      Dim row As DataRow
      Try
         dt.Columns.Add("STATUS", Type.GetType("System.String"))
         row = dt.NewRow()
         row.Item("STATUS") = mensagem
         dt.Rows.Add(row)
         Return (dt)
      Catch ex As Exception
         Return (New DataTable)
      End Try
   End Function

#End Region


End Class
End Namespace
