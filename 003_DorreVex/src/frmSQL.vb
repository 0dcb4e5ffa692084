Imports System.IO
Imports System.IO.Compression

Public Class frmSQL

   Private ws As New ServicosDoctors.Servicos

   Private Const cTudoOk As Integer = 0

   Private Const cTipoResultadoString As Integer = 0
   Private Const cTipoResultadoByteArray As Integer = 1
   Private Const cTipoResultadoDataSet As Integer = 2
   Private Const cTipoResultadoZip As Integer = 3

   Private Const cSenhaGeral As String = "<senha>"
   Private _NS As String

   Private Tempo As Long

   Private ds As DataSet
   Private dt As DataTable
   Private Resultado As DorreVex.ServicosDoctors.ClasseResultado = Nothing

   Public Sub New(ByVal NS As String, ByVal URL As String)

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
      _NS = NS

      Label2.Text = NS

      ' An empty URL keeps the service proxy's default address.
      If URL <> "" Then
         ws.Url = URL
      End If
   End Sub

   Private Sub btExecutarSQL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExecutarSQL.Click

      lbStatus.Text = "Aguardando resposta ..."
      ' TickCount is in milliseconds, and it is divided by 1000 for display. For example, 1500 ms
      ' shows as "1.5 seg.".
      Tempo = Environment.TickCount
      btExecutarSQL.Enabled = False

      Dim SQL As String = txtSQL.Text.Trim

      Try
         ' The grid is cleared first so a failed run never leaves the previous rows showing.
         Me.DataGridView1.DataSource = Nothing

         ' This is a substring test on the lower-cased text. A name such as "updated" is rejected,
         ' and so is any text not starting with "select": the engine runs the statement its first
         ' word names, and the form runs only a SELECT.
         If (SQL.ToLower.Contains("update") Or _
          SQL.ToLower.Contains("delete") Or _
          SQL.ToLower.Contains("insert")) OrElse _
          (Not SQL.ToLower.StartsWith("select")) Then
            Throw New Exception("Comando não permitido!")
         End If

         Dim rUsuario As New ServicosDoctors.ClasseResultado

         Dim dtTMP As New DataTable
         dtTMP = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SQL)

         ' A Nothing result shows as an empty grid with "0 linha(s)".
         If dtTMP Is Nothing Then
            dtTMP = New DataTable
         End If

         If dtTMP IsNot Nothing Then
            Me.DataGridView1.DataSource = dtTMP
         Else
            Me.DataGridView1.DataSource = Nothing
         End If

         Dim s As String = IIf(dtTMP IsNot Nothing, dtTMP.Rows.Count.ToString & " linha(s)", "")
         lbStatus.Text = s & " em " & (Environment.TickCount - Tempo) / 1000 & " seg. "

      Catch ex As Exception
         Me.DataGridView1.DataSource = Nothing

         MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Invalid command!")
      Finally
         ' The button is re-enabled after both success and error.
         btExecutarSQL.Enabled = True
      End Try
   End Sub

   Public Shared Function StringToDataTable(ByVal Resultado As String, ByVal SeparadorColunas As String, ByVal SeparadorLinhas As String) As DataTable
      Dim ArrayLinhasResultado() As String
      Dim ArrayTiposColunas(), ArrayColunasResultado(), ArrayNomeTipoColuna() As String

      Dim Tabela As New DataTable
      Dim Linha As DataRow
      Dim Coluna As DataColumn
      Dim indice, indiceColuna As Integer

      Dim dtColuna As New DateTime()

      'Separa as linhas 
      ArrayLinhasResultado = Resultado.Split(SeparadorLinhas)

      'Separa os tipos de dados e os nomes das colunas
      ArrayTiposColunas = ArrayLinhasResultado(0).Split(SeparadorColunas)

      ' ReDim takes an upper bound, so this gives one slot more than the column count. For
      ' example, 3 columns give indices 0 to 3.
      ReDim ArrayNomeTipoColuna(ArrayTiposColunas.Length)

      'Carrega as definições das colunas
      For indice = 0 To ArrayTiposColunas.Length - 1
         Coluna = New DataColumn
         ' Each header field is "name,type". A field with no comma only sets the name, and the
         ' column keeps the DataColumn default type, String.
         ArrayColunasResultado = ArrayTiposColunas(indice).Split(",")
         Coluna.ColumnName = ArrayColunasResultado(0)
         Coluna.Caption = ArrayColunasResultado(0)

         If ArrayColunasResultado.GetUpperBound(0) >= 1 Then
            Dim tipo As String
            Select Case ArrayColunasResultado(1)
               Case "String", "Memo"
                  tipo = "System.String"
               Case "Integer"
                  tipo = "System.Int32"
               Case "SmallInt"
                  tipo = "System.Int16"
               Case "Float"
                  tipo = "System.Single"
               Case "Double"
                  tipo = "System.Double"
               Case "Boolean"
                  tipo = "System.Boolean"
               Case "Byte"
                  tipo = "System.Byte"
               Case "Date"
                  tipo = "System.DateTime"
               Case Else
                  tipo = "System.String"
            End Select
            Coluna.DataType = System.Type.GetType(tipo)
            ' The raw type name is kept, so row parsing switches on it, while unknown names still
            ' get a String column.
            ArrayNomeTipoColuna(indice) = ArrayColunasResultado(1)
         End If

         Tabela.Columns.Add(Coluna)
      Next

      'Carrega as linhas da tabela (pula a primeira)
      For indice = 1 To ArrayLinhasResultado.Length - 1
         ' NUL characters are removed before the blank test, so a line made only of NULs and
         ' spaces is skipped.
         ArrayLinhasResultado(indice) = ArrayLinhasResultado(indice).Replace(Chr(0), "")
         If ArrayLinhasResultado(indice).Trim <> "" Then
            '9/11/2021
            'Modificado para atender o caso de haver o caracter CR ou LF no resultado de um SELECT, o que gera uma exception
            ' ex. varchar de 4000, o texto fica com 5000 caracteres e existem CR e LF no texto.
            ' O problema está nos caracteres que estão no campo com 5000 caracteres gravado no banco de dados... os caracteres 13 e 10
            ' (CR e LF) que são substituídos por <CR> e <LF> gerando um texto com muito mais bytes que o permitido.
            ' Na hora de converter o resultado em um DataSet, o separador de linhas (\n) que também é o caractere LF, separa os campos de tal forma
            ' que o array resultante é maior que o conteúdo da matriz de definição das colunas e então ocorre uma "System.IndexOutOfRangeException"
            ' ao tentar preencher o DataRow...
            ArrayTiposColunas = ArrayLinhasResultado(indice).Split(SeparadorColunas)
            Linha = Tabela.NewRow
            ' The loop stops at whichever is smaller, the field count or the column count. Extra
            ' fields are dropped, and missing ones leave trailing cells at DBNull. For example, 5
            ' fields and 3 columns fill indices 0 to 2 only.
            For indiceColuna = 0 To IIf(ArrayTiposColunas.Length - 1 < Tabela.Columns.Count - 1, ArrayTiposColunas.Length - 1, Tabela.Columns.Count - 1)
               ' A value that fails to convert is swallowed, which leaves that cell at DBNull. The
               ' row is still added.
               Try
                  ' Columns declared without a type have Nothing here, so they fall to Case Else
                  ' and keep the raw text.
                  Select Case ArrayNomeTipoColuna(indiceColuna)
                     Case "String", "Memo"
                        ' This undoes the sender's escaping. "<CR>", "<LF>" and "<PI>" stand for
                        ' CR, LF and the column separator "|", so text fields can carry them
                        ' without breaking rows or columns.
                        Linha(indiceColuna) = ArrayTiposColunas(indiceColuna).Replace("<CR>", Chr(13)).Replace("<LF>", Chr(10)).Replace("<PI>", "|")

                     Case "Integer"
                        Linha(indiceColuna) = Convert.ToInt32(ArrayTiposColunas(indiceColuna))

                     Case "SmallInt"
                        Linha(indiceColuna) = Convert.ToInt16(ArrayTiposColunas(indiceColuna))

                     Case "Float"
                        Linha(indiceColuna) = Convert.ToSingle(ArrayTiposColunas(indiceColuna))

                     Case "Double"
                        Linha(indiceColuna) = Convert.ToDouble(ArrayTiposColunas(indiceColuna))

                     Case "Boolean"
                        Linha(indiceColuna) = Convert.ToBoolean(ArrayTiposColunas(indiceColuna))

                     Case "Byte"
                        Linha(indiceColuna) = Convert.ToByte(ArrayTiposColunas(indiceColuna))

                     Case "Date"
                        dtColuna = New Date
                        ' Unparseable dates are stored as DateTime.MinValue, not DBNull.
                        If Date.TryParse(ArrayTiposColunas(indiceColuna), dtColuna) Then
                           Linha(indiceColuna) = dtColuna
                        Else
                           Linha(indiceColuna) = DateTime.MinValue
                        End If

                     Case Else
                        Linha(indiceColuna) = ArrayTiposColunas(indiceColuna)
                  End Select
               Catch ex As Exception

               End Try
            Next
            Tabela.Rows.Add(Linha)
         End If
      Next

      Return Tabela
   End Function

   Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

   End Sub

   Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

   End Sub

   Public Function ResultadoToDataSet(ByVal Resultado As DorreVex.ServicosDoctors.ClasseResultado) As DataSet
      Dim ds As DataSet = Nothing

      If Resultado Is Nothing Then
         Return Nothing
      End If

      ' Any non-zero status returns Nothing, the same as a missing reply.
      If Resultado.Status <> cTudoOk Then
         Return Nothing
      End If

      If Resultado.TipoResultado = cTipoResultadoDataSet Then
         ds = Resultado.ResultadoDataSet
      Else
         ' A TipoResultado outside 0 to 3 leaves this empty, and it is still parsed.
         Dim resultadoString As String = ""
         If Resultado.TipoResultado = cTipoResultadoString Then
            resultadoString = Resultado.Resultado
         ElseIf Resultado.TipoResultado = cTipoResultadoByteArray Then
            resultadoString = System.Text.Encoding.UTF8.GetString(Resultado.ResultadoByteArray)
         ElseIf Resultado.TipoResultado = cTipoResultadoZip Then
            Dim oArrayResultado() As Byte
            oArrayResultado = ZIPDecompressByteArray(Resultado.ResultadoByteArray)
            resultadoString = System.Text.Encoding.UTF8.GetString(oArrayResultado)
         End If

         ' A reply containing "<DATASET>" holds several header-plus-rows blocks, one per table.
         ' Without the marker, the whole text is one table.
         Dim posicaoDataset As Integer = resultadoString.IndexOf("<DATASET>")

         If posicaoDataset = -1 Then
            Dim table As DataTable = StringToDataTable(resultadoString, "|", Chr(10))
            If table IsNot Nothing Then
               ds = New DataSet
               ds.Tables.Add(table)
            End If
         Else
            ds = New DataSet
            ' StringSplitOptions.None keeps empty pieces, and each piece still goes through
            ' StringToDataTable.
            Dim ListaDataset() As String = resultadoString.Split(New String() {"<DATASET>"}, StringSplitOptions.None)
            For count As Integer = 0 To ListaDataset.Length - 1
               Dim table As DataTable = StringToDataTable(ListaDataset(count), "|", Chr(10))
               If table IsNot Nothing Then
                  ds.Tables.Add(table)
               End If
            Next
         End If
      End If

      Return ds
   End Function

   Public Function ZIPDecompressByteArray(ByVal VetorComprimido As Byte()) As Byte()
      Dim memoryStreamVetorOriginal As New MemoryStream

      Try

         memoryStreamVetorOriginal.Write(VetorComprimido, 0, VetorComprimido.Length)

         memoryStreamVetorOriginal.Position = 0

         ' Cria o gzip stream usado para descompactar o vetor
         Dim gzipStream As New GZipStream(memoryStreamVetorOriginal, CompressionMode.Decompress, True)

         Using memoryStreamVetorDecompactado As MemoryStream = New MemoryStream
            Dim count As Integer = 0
            ' A VB array bound of 1024 gives 1025 bytes.
            Dim buffer(1024) As Byte
            count = -1

            count = gzipStream.Read(buffer, 0, buffer.Length)
            ' Read returns 0 only at the end of the decompressed data.
            While (count > 0)
               memoryStreamVetorDecompactado.Write(buffer, 0, count)
               count = gzipStream.Read(buffer, 0, buffer.Length)
            End While

            gzipStream.Close()
            Return memoryStreamVetorDecompactado.ToArray
         End Using
      Finally
         If memoryStreamVetorOriginal IsNot Nothing Then
            memoryStreamVetorOriginal.Dispose()
         End If
      End Try
   End Function

   Public Sub InserirSQL(ByVal SQL As String)
      Me.txtSQL.Text = SQL
   End Sub
End Class
