Imports System.Text
Imports Newtonsoft.Json

Module utilWebService
    Private Const cRetornoString As Integer = 0
    Private Const cRetornoByteArray As Integer = 1
    ''' <summary>
    ''' The DataSet branch tests the literal 2, so changing this constant alone does not move that
    ''' branch.
    ''' </summary>
    Private Const cRetornoDataSet As Integer = 2
    Private Const cRetornoZip As Integer = 3

    Public Function DataSetToResultado(Ds As DataSet, TipoResultado As Integer) As DorreVex.ServicosDoctors.ClasseResultado
        Dim Resultado As New DorreVex.ServicosDoctors.ClasseResultado
        Dim TipoColuna As String

        Resultado.Status = DorreVex.ServicosDoctors.ClasseResultado.eStatus.OK
        Resultado.Resultado = ""
        Resultado.TipoResultado = TipoResultado

        'Vai alterar a forma de preencher o resultado do dataset de retorno
        'no resultado em byte array, retornará byte[] com os dados do dataset
        If TipoResultado = cRetornoDataSet Then
            'Retorna o dataset direto
            Resultado.ResultadoDataSet = Ds
        Else
            'Caso seja o tipo de resultado string ou byte array, prepara o resultado
            Dim s As New StringBuilder
            ' A null DataSet or one with no tables returns the empty result. Only the first table
            ' is ever serialized.
            If Not Ds Is Nothing Then
                If Ds.Tables.Count > 0 Then
                    ' Any failure leaves Resultado empty, with Status still 0. The caller cannot
                    ' tell a failure from an empty result.
                    Try
                        'Pega o nome do fields e o tipo, separados por virgula e pipes | entre os campos
                        For iCol As Integer = 0 To Ds.Tables(0).Columns.Count - 1
                            TipoColuna = ObtemNomeTipoColuna(Ds.Tables(0).Columns(iCol))

                            'Coloca o nome do campo e o tipo
                            s.Append(Ds.Tables(0).Columns(iCol).ColumnName & "," & TipoColuna)

                            ' A string column with MaxLength -1 (no limit set) gets no length, so
                            ' its header entry is just "Name,String".
                            If TipoColuna = "String" Then
                                'se o campo for um varchar/string, tenta pegar o seu tamanho
                                If Ds.Tables(0).Columns(iCol).MaxLength >= 0 Then
                                    s.Append("," & Ds.Tables(0).Columns(iCol).MaxLength.ToString)
                                End If
                            ElseIf TipoColuna = "Memo" Then
                                ' A Memo column always carries the fixed length 1, whatever its
                                ' real MaxLength. For example, a column "Obs" with MaxLength 500
                                ' becomes "Obs,Memo,1".
                                s.Append(",1")
                            End If

                            'Se não for a ultima coluna, adiciona o separador
                            If iCol < Ds.Tables(0).Columns.Count - 1 Then
                                s.Append("|")
                            End If
                        Next

                        'Quebra a linha para pegar os dados
                        s.Append(vbLf)

                        'Pega os dados do dataset
                        For iLin As Integer = 0 To Ds.Tables(0).Rows.Count - 1
                            For iCol As Integer = 0 To Ds.Tables(0).Columns.Count - 1
                                ' Append(Object) writes ToString in the current culture, so dates
                                ' and decimals follow the server's regional settings. A DBNull
                                ' value writes nothing, leaving an empty field between pipes.
                                s.Append(LimpaValorCampo(Ds.Tables(0).Rows(iLin).Item(iCol)))

                                'Se não for a ultima coluna, adiciona o separador
                                If iCol < Ds.Tables(0).Columns.Count - 1 Then
                                    s.Append("|")
                                End If
                            Next iCol

                            'Adiciona a quebra de linhas entre as linhas
                            If iLin < Ds.Tables(0).Rows.Count - 1 Then
                                ' There is no line feed after the last row. An empty table
                                ' therefore yields only the header line ending in a line feed.
                                s.Append(vbLf)
                            End If
                        Next iLin

                        'Retorna o resultado no formato pedido
                        If TipoResultado = cRetornoString Then
                            Resultado.Resultado = s.ToString
                        ElseIf TipoResultado = cRetornoByteArray Then
                            Resultado.ResultadoByteArray = Text.Encoding.UTF8.GetBytes(s.ToString)
                        End If

                    Catch
                        'Monta um resultado vazio, caso não consiga
                    End Try
                End If
            End If
        End If

        Return Resultado
    End Function

    Function ConvertDataSetToByteArray(ds As DataSet) As Byte()
        ConvertDataSetToByteArray = DataSetToByteArray(ds)
    End Function

    ''' <summary>
    ''' This builds the same header and row text as DataSetToResultado, encoded as UTF-8. It returns
    ''' Nothing for a null DataSet, no tables, or any failure.
    ''' </summary>
    Function DataSetToByteArray(ds As DataSet) As Byte()
        Dim bResultado As Byte() = Nothing
        Dim TipoColuna As String

        'Vai preenchendo o resultado
        Dim s As New System.Text.StringBuilder

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                Try
                    'Pega o nome do fields e o tipo, separados por virgula e pipes | entre os campos
                    For iCol As Integer = 0 To ds.Tables(0).Columns.Count - 1
                        'Ajusta o tipo de campo para ser mais compativel com o DoctorsSync
                        TipoColuna = ObtemNomeTipoColuna(ds.Tables(0).Columns(iCol))

                        'Coloca o nome do campo e o tipo
                        s.Append(ds.Tables(0).Columns(iCol).ColumnName & "," & TipoColuna)

                        If TipoColuna = "String" Then
                            'se o campo for um varchar/string, tenta pegar o seu tamanho
                            If ds.Tables(0).Columns(iCol).MaxLength >= 0 Then
                                s.Append("," & ds.Tables(0).Columns(iCol).MaxLength.ToString)
                            End If
                        ElseIf TipoColuna = "Memo" Then
                            s.Append(",1")
                        End If

                        'Se não for a ultima coluna, adiciona o separador
                        If iCol < ds.Tables(0).Columns.Count - 1 Then
                            s.Append("|")
                        End If
                    Next

                    'Quebra a linha para pegar os dados
                    s.Append(vbLf)

                    'Pega os dados do dataset
                    For iLin As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        For iCol As Integer = 0 To ds.Tables(0).Columns.Count - 1
                            s.Append(LimpaValorCampo(ds.Tables(0).Rows(iLin).Item(iCol)))

                            'Se não for a ultima coluna, adiciona o separador
                            If iCol < ds.Tables(0).Columns.Count - 1 Then
                                s.Append("|")
                            End If
                        Next iCol

                        'Adiciona a quebra de linhas entre as linhas
                        If iLin < ds.Tables(0).Rows.Count - 1 Then
                            s.Append(vbLf)
                        End If
                    Next iLin

                    'Converte para byte[] para gerar o zip
                    bResultado = Text.Encoding.UTF8.GetBytes(s.ToString)

                Catch
                    'Monta um resultado vazio, caso não consiga
                End Try
            End If
        End If

        Return bResultado
    End Function


    Private Function LimpaValorCampo(Valor As Object) As Object
        'Troca os separadores de campo e de linha nos textos por <LF>, <CR> e <PI>, como o receptor espera
        If TypeOf Valor Is String Then
            Return CStr(Valor).Replace(vbLf, "<LF>").Replace(vbCr, "<CR>").Replace("|", "<PI>")
        End If
        Return Valor
    End Function

    Private Function ObtemNomeTipoColuna(Field As DataColumn) As String
        ObtemNomeTipoColuna = ObtemNomeTipoColuna(Field.DataType, Field.MaxLength)
    End Function

    ''' <summary>
    ''' Strings longer than 256 map to Memo, but -1 (unlimited) is not above 256, so it stays
    ''' String. Types not listed, such as Int64 or Decimal, are reported as String.
    ''' </summary>
    Private Function ObtemNomeTipoColuna(Campo As Type, Tamanho As Integer) As String
        Dim TipoBinding As String = Campo.ToString

        'Ajusta os tipos de dados para ser mais compatíveis com o DoctorsSync
        Select Case TipoBinding
            Case "System.String"
                'salva varchar > 256, para tratamento no DoctorsSync como memo
                If Tamanho > 256 Then
                    ObtemNomeTipoColuna = "Memo"
                Else
                    ObtemNomeTipoColuna = "String"
                End If
            Case "System.Int32"
                ObtemNomeTipoColuna = "Integer"
            Case "System.Int16"
                ObtemNomeTipoColuna = "SmallInt"
            Case "System.Single"
                ObtemNomeTipoColuna = "Float"
            Case "System.Double"
                ObtemNomeTipoColuna = "Double"
            Case "System.Boolean"
                ObtemNomeTipoColuna = "Boolean"
            Case "System.Byte"
                ObtemNomeTipoColuna = "Byte"
            Case "System.DateTime", "System.Date"
                ObtemNomeTipoColuna = "Date"
            Case Else
                ObtemNomeTipoColuna = "String"
        End Select

    End Function

    Public Function ConvertClasseClienteToJson(obj As Object) As String
        Dim resultado As String = ""

        ' Default serializer settings are used, so a null object yields the text "null".
        resultado = JsonConvert.SerializeObject(obj)

        Return resultado
    End Function

    Public Function UCaseNomes(nome As String) As String
        Dim resultado As String = ""
        Try
            ' ToLower comes first because ToTitleCase leaves all-caps words unchanged. For
            ' example, "MARIA DA SILVA" becomes "Maria Da Silva", and connectives like "da" are
            ' capitalized too.
            resultado = Globalization.CultureInfo. _
                        CurrentCulture. _
                        TextInfo.ToTitleCase(nome.ToLower)
            Return resultado
        Catch ex As Exception
            ' A null name fails on ToLower and comes back as Nothing.
            Return nome
        End Try
    End Function

    ''' <summary>
    ''' Sends an e-mail through the cloud service's debug operation, signed with the day's key of
    ''' this serial number. Remetente and IsHtml are not part of that operation. True when the
    ''' service answers with status 0; a failure of the call gives False.
    ''' </summary>
    Public Function EnviaEmailViaWebServiceCalrolia(ByVal Destino As String, ByVal Assunto As String, ByVal Corpo As String, ByVal Remetente As String, ByVal IsHtml As Boolean) As Boolean
        Try
            Dim ns As String = utilGenerics.getNumerosFromString(NumeroSerieSistema)
            Dim chave As String = DoctorsOffice.Util.AgendamentoOnline.AgOnlineKeys.getAPIPESPrivateKeyV2(ns, Now.ToString("yyyyMMdd"), True)
            Dim ws As New ServicosDoctors.Servicos
            Return ws.CalroliaApiEnviarDadosDebug(chave, ns, Destino, Assunto, Corpo).Status = ServicosDoctors.ClasseResultado.eStatus.OK
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
