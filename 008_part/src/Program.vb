' Validates one XML file, or every *.xml in a folder, against a schema folder and writes
' Portuguese error messages to a .ERR file beside each XML, deleting that file when the XML
' passes. Main checks the arguments and hands each file to ValidateSingleXml. ValidateSingleXml
' builds a schema set, points the shared CurrentValidationErrors at its own list, and reads the
' document so that ValidationHandler can collect messages. ValidationHandler passes each message
' through TranslateError and drops repeats. Problems with the arguments themselves go to
' VALIDACAO.ERR in the current directory.
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema

Module Program
    ''' <summary>
    ''' Shared between ValidateSingleXml and ValidationHandler. It must be set to the current file's
    ''' list before reading starts. Files are validated one after another, so each list receives
    ''' only its own file's messages.
    ''' </summary>
    Private CurrentValidationErrors As List(Of String)

    Sub Main(ByVal args As String())
        Try
            ' Espera dois parâmetros: <pasta_xsd> <xml_ou_pasta_xml>
            If args.Length < 2 Then
                WriteSingleError("Parâmetros insuficientes. Esperado: <xml_ou_pasta> <pasta_xsd>.", "VALIDACAO.ERR")
                Return
            End If

            ' The code takes the first argument as the schema folder and the second as the XML
            ' file or folder.
            Dim xmlTarget As String = args(1)
            Dim xsdPath As String = args(0)

            ' Verifica se pasta XSD existe
            If Not Directory.Exists(xsdPath) Then
                WriteSingleError("Pasta de XSD não encontrada: " & xsdPath, "VALIDACAO.ERR")
                Return
            End If

            ' Caso o destino seja uma pasta
            If Directory.Exists(xmlTarget) Then
                Dim xmlFiles() As String = Directory.GetFiles(xmlTarget, "*.xml")
                If xmlFiles.Length = 0 Then
                    WriteSingleError("Nenhum arquivo XML encontrado na pasta: " & xmlTarget, "VALIDACAO.ERR")
                    Return
                End If
                ' Each file gets its own report. A failure in one file is caught inside
                ' ValidateSingleXml, so the loop goes on to the next file.
                For Each xmlFile As String In xmlFiles
                    ValidateSingleXml(xmlFile, xsdPath)
                Next

            ' Caso o destino seja um único arquivo XML
            ElseIf File.Exists(xmlTarget) Then
                ValidateSingleXml(xmlTarget, xsdPath)

            Else
                WriteSingleError("O caminho informado não é arquivo nem pasta: " & xmlTarget, "VALIDACAO.ERR")
            End If

        Catch ex As Exception
            ' Catches anything thrown by the argument checks or the directory listing and reports
            ' it in VALIDACAO.ERR rather than in a per-file report.
            WriteSingleError("Erro inesperado: " & ex.Message, "VALIDACAO.ERR")
        End Try
    End Sub

    Private Sub ValidateSingleXml(ByVal xmlPath As String, ByVal xsdFolder As String)
        Dim errors As New List(Of String)
        ' For "C:\in\guia.xml" this gives "C:\in\guia.ERR", so the report always sits next to its
        ' XML.
        Dim errFile As String = Path.ChangeExtension(xmlPath, ".ERR")

        Try
            ' Configuração base para validar com schema
            Dim settings As New XmlReaderSettings With {
                .ValidationType = ValidationType.Schema,
                .ValidationFlags = XmlSchemaValidationFlags.ProcessInlineSchema _
                                   Or XmlSchemaValidationFlags.ProcessSchemaLocation _
                                   Or XmlSchemaValidationFlags.ReportValidationWarnings _
                                   Or XmlSchemaValidationFlags.ProcessIdentityConstraints
            }

            ' Constrói o SchemaSet (XSD + DS)
            Dim schemaSet As New XmlSchemaSet()

            ' XSD minimal embutido do DS (para resolver xmldsig sem arquivo externo)
            Dim dsMinimalXsd As String = "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:ds=""http://www.w3.org/2000/09/xmldsig#"" targetNamespace=""http://www.w3.org/2000/09/xmldsig#"" elementFormDefault=""qualified"">" &
                                         "<xs:complexType name=""SignatureType""><xs:sequence/></xs:complexType>" &
                                         "<xs:element name=""Signature"" type=""ds:SignatureType""/></xs:schema>"

            ' Loaded under the xmldsig namespace so the set holds a ds:Signature definition when
            ' the main schema is compiled.
            Using reader As New StringReader(dsMinimalXsd)
                Using dsReader As XmlReader = XmlReader.Create(reader)
                    schemaSet.Add("http://www.w3.org/2000/09/xmldsig#", dsReader)
                End Using
            End Using

            ' Adiciona o XSD principal (tiss*.xsd) encontrado na pasta
            Dim tissXsdPath As String = Directory.GetFiles(xsdFolder, "tissV*.xsd").FirstOrDefault()
            ' If several files match, only the first one returned by GetFiles is used. If none
            ' match, the message is recorded but reading still goes ahead, with only the signature
            ' schema in the set.
            If tissXsdPath Is Nothing Then
                errors.Add("Nenhum XSD principal encontrado na pasta: " & xsdFolder)
            Else
                Using schemaReader As XmlReader = XmlReader.Create(tissXsdPath)
                    Dim schema As XmlSchema = XmlSchema.Read(schemaReader, Nothing)
                    schemaSet.Add(schema)
                End Using
            End If

            ' Compile throws on a broken or unresolvable schema. The outer catch handles it and
            ' writes a single message to errFile, replacing any collected list.
            schemaSet.Compile()
            settings.Schemas = schemaSet

            ' Identifica erros traduzidos
            CurrentValidationErrors = errors
            ' settings is created anew on every call, so the handler is attached exactly once per
            ' file.
            AddHandler settings.ValidationEventHandler, AddressOf ValidationHandler

            ' Tenta validar o XML
            Try
                Using reader As XmlReader = XmlReader.Create(xmlPath, settings)
                    ' Reading drives validation. Because a handler is attached, validation
                    ' problems are raised as events and reading continues past them.
                    While reader.Read()
                        ' Apenas percorre o arquivo para acionar o handler
                    End While
                End Using
            Catch ex As Exception
                ' A malformed document throws here. Messages gathered up to that point are kept,
                ' and this one is appended after them.
                errors.Add("Erro ao ler/validar o XML: " & ex.Message)
            End Try

            ' Salva erros se existirem
            If errors.Count > 0 Then
                File.WriteAllLines(errFile, errors.ToArray(), System.Text.Encoding.Default)
            Else
                ' Removes a report left by an earlier run. File.Delete does nothing when the file
                ' is absent.
                File.Delete(errFile)
            End If
        Catch ex As Exception
            WriteSingleError("Erro inesperado ao validar '" & xmlPath & "': " & ex.Message, errFile)
        End Try
    End Sub

    ''' <summary>
    ''' The text checks here and in TranslateError match Portuguese wording only, so they work on
    ''' messages produced in that language.
    ''' </summary>
    Private Sub ValidationHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Dim msg As String = e.Message

        ' Ignora erro de mensagemTISS duplicada
        If msg.Contains("mensagemTISS") AndAlso msg.Contains("já foi declarado") Then
            ' A duplicate-declaration message about mensagemTISS is dropped outright. Other
            ' duplicate-declaration messages still reach TranslateError.
            Return
        End If

        ' Converte para mensagem mais exemplificativa
        Dim translated As String = TranslateError(msg)
        If Not String.IsNullOrEmpty(translated) Then
            ' Evita duplicação
            If CurrentValidationErrors.Contains(translated) Then
                ' Comparison is on the translated text, which embeds the original message, so only
                ' identical framework messages are merged.
                Return
            End If

            CurrentValidationErrors.Add(translated)
        End If
    End Sub

    ''' <summary>
    ''' Write failures are swallowed, so a report that cannot be written leaves no trace.
    ''' </summary>
    Private Sub WriteSingleError(ByVal msg As String, ByVal errPath As String)
        Try
            File.WriteAllText(errPath, msg, System.Text.Encoding.Default)
        Catch
            ' Erro silencioso se não conseguir gravar
        End Try
    End Sub

    ''' <summary>
    ''' Branches are tested in order and the first match wins. A message containing "inválido" and
    ''' "lista de possíveis elementos esperados" gets the out-of-order text even if it also mentions
    ''' "atributo". Each result keeps the original message after the explanation, and unmatched
    ''' messages get a generic prefix.
    ''' </summary>
    Private Function TranslateError(ByVal msg As String) As String
        ' Lowercasing removes case differences but keeps accents, which is why most checks also
        ' test an unaccented spelling.
        Dim lower As String = msg.ToLower()

        If lower.Contains("conteúdo incompleto") OrElse lower.Contains("conteudo incompleto") Then
            Return "Algum campo obrigatório não foi informado ou está fora da ordem esperada. Detalhes técnicos: " & msg

        ElseIf lower.Contains("inválido") AndAlso lower.Contains("lista de possíveis elementos esperados") Then
            Return "Há um elemento fora de ordem ou não permitido nesta posição. Verifique a estrutura do XML. Detalhes: " & msg

        ElseIf lower.Contains("falha na restrição enumeration") Then
            Return "O valor informado não é permitido para este campo. Use apenas valores válidos conforme o padrão TISS. Detalhes: " & msg

        ElseIf lower.Contains("é não declarado") OrElse lower.Contains("nao declarado") Then
            Return "O XML faz referência a um tipo que não existe no padrão TISS. Isso geralmente indica erro estrutural ou XSD faltando. Detalhes: " & msg

        ElseIf lower.Contains("já foi declarado") OrElse lower.Contains("ja foi declarado") Then
            Return "O XML contém elementos duplicados onde apenas um deveria existir. Detalhes: " & msg

        ElseIf lower.Contains("não foi declarado") OrElse lower.Contains("nao foi declarado") Then
            Return "O XML contém um elemento que não faz parte do padrão TISS ou está no namespace errado. Detalhes: " & msg

        ElseIf lower.Contains("atributo") AndAlso lower.Contains("inválido") Then
            Return "Um atributo informado não é permitido para este elemento. Detalhes: " & msg

        ElseIf lower.Contains("não é válido") OrElse lower.Contains("nao e valido") Then
            Return "O valor informado não atende ao formato esperado pelo padrão TISS. Detalhes: " & msg

        ElseIf lower.Contains("namespace") AndAlso lower.Contains("não corresponde") Then
            Return "O XML está usando um namespace incorreto. Verifique se todos os elementos usam o namespace TISS correto. Detalhes: " & msg

        Else
            Return "Erro de validação: " & msg
        End If
    End Function

End Module
